#!/usr/bin/env bash
# Starts the stand-ins that the parts need on this machine and keeps them in the foreground until
# Ctrl+C (or until this script is stopped):
#   - the RFID middleware server stand-in (stubs/RFIDServer), on tcp://localhost:18085,
#     over the tag field file given as the first argument (default stubs/RFIDServer/field.xml).
# Build the solution first (see README.md).
set -u
cd "$(dirname "$0")/.."
field=${1:-stubs/RFIDServer/field.xml}
pids=()
stop() { kill "${pids[@]}" 2>/dev/null; wait 2>/dev/null; }
trap stop EXIT
trap 'exit 0' INT TERM

mono stubs/RFIDServer/bin/Debug/net48/RFIDServer.exe stubs/RFIDServer/RFIDServer.xml "$field" &
pids+=($!)

wait
