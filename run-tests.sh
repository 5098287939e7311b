#!/usr/bin/env bash
# The suite's test command: builds the solution, starts what the tests need (an Xvfb display and
# the stand-ins under stubs/), runs every test project under Mono, stops what it started and exits
# non-zero on any failure.
set -u
cd "$(dirname "$0")"
export MONO_IOMAP=all
dotnet build EnterpriseApplications.sln -nologo -v q || exit 1

started=()
cleanup() { for pid in "${started[@]}"; do kill "$pid" 2>/dev/null; done; wait 2>/dev/null; }
trap cleanup EXIT

if [ -z "${DISPLAY:-}" ]; then
  Xvfb :97 -screen 0 1280x1024x24 >/dev/null 2>&1 &
  started+=($!)
  export DISPLAY=:97
fi

# The stand-ins, over a copy of the tag field that the tests may edit (RFID_FIELD names it) and a
# fresh MariaDB data folder.
mkdir -p .run
rm -rf .run/test-mariadb
cp stubs/RFIDServer/field.xml .run/field.xml
export RFID_FIELD=$PWD/.run/field.xml
stubs/start-standins.sh "$RFID_FIELD" .run/test-mariadb > .run/standins.log 2>&1 &
started+=($!)
for port in 18085 7500 11433; do
  for i in $(seq 1 120); do
    (exec 3<>/dev/tcp/127.0.0.1/$port) 2>/dev/null && break
    sleep 1
  done
done

# The test projects share the stand-ins' state, so they run one after another.
dotnet test EnterpriseApplications.sln --no-build -nologo -m:1 2>&1 | tee .run/test.log
rc=${PIPESTATUS[0]}
passed=$(grep -o 'Passed: *[0-9]*' .run/test.log | awk '{s+=$2} END {print s+0}')
failed=$(grep -o 'Failed: *[0-9]*' .run/test.log | awk '{s+=$2} END {print s+0}')
echo "tests: $passed passed, $failed failed"
exit $rc
