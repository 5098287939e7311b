#!/usr/bin/env bash
# Starts the stand-ins that the parts need on this machine and keeps them in the foreground until
# Ctrl+C (or until this script is stopped):
#   - MariaDB, with its own data folder (default .run/mariadb) on localhost:13306, not as a system
#     service; each part's schema (the parts' src/*.sql) is loaded at every start;
#   - the SQL Server stand-in (stubs/SqlServer) on localhost,11433, handing on to that MariaDB;
#   - the RFID middleware server stand-in (stubs/RFIDServer) on tcp://localhost:18085, over the tag
#     field file given as the first argument (default stubs/RFIDServer/field.xml).
# Build the solution first (see README.md).
#   stubs/start-standins.sh [field.xml] [mariadb-data-folder]
set -u
cd "$(dirname "$0")/.."
field=${1:-stubs/RFIDServer/field.xml}
data=$(realpath -m "${2:-.run/mariadb}")
pids=()
stop() { kill "${pids[@]}" 2>/dev/null; wait 2>/dev/null; }
trap stop EXIT
trap 'exit 0' INT TERM

if [ ! -d "$data/mysql" ]; then
  mkdir -p "$data"
  mariadb-install-db --no-defaults --datadir="$data" --user="$(id -un)" --auth-root-authentication-method=normal >/dev/null || exit 1
fi
mariadbd --no-defaults --datadir="$data" --socket="$data/mariadb.sock" --pid-file="$data/mariadb.pid" \
  --port=13306 --bind-address=127.0.0.1 --user="$(id -un)" --lower-case-table-names=1 --skip-log-bin \
  > "$data.log" 2>&1 &
pids+=($!)
for i in $(seq 1 60); do [ -S "$data/mariadb.sock" ] && break; sleep 0.5; done
for sql in stubs/SqlServer/setup.sql */src/*.sql; do
  mariadb --no-defaults -uroot --socket="$data/mariadb.sock" < "$sql" || { echo "could not load $sql"; exit 1; }
done

mono stubs/SqlServer/bin/Debug/net48/SqlServer.exe 11433 localhost 13306 &
pids+=($!)

mono stubs/RFIDServer/bin/Debug/net48/RFIDServer.exe stubs/RFIDServer/RFIDServer.xml "$field" &
pids+=($!)

wait
