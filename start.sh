#!/usr/bin/env bash
# Starts the Data Feeder under Mono from its build folder, with the stand-ins from stubs/ it needs:
# the quote service (QuoteServer.exe, reached through http_proxy) and a process named Broker for
# CONNECT TO AMIBROKER to find. The AmiBroker stand-in itself (AmiBroker.dll) lies beside the program.
set -e
here=$(cd "$(dirname "$0")" && pwd)
port=${QUOTE_PORT:-8089}
cd "$here/RenveTec/src/bin/Debug/net48"
trap 'kill $(jobs -p) 2>/dev/null' EXIT
mono "$here/stubs/QuoteServer/bin/Debug/net48/QuoteServer.exe" "$port" &
cp /bin/sleep Broker
./Broker infinity &
export http_proxy=http://127.0.0.1:$port MONO_IOMAP=all
if [ -n "$DISPLAY" ]; then mono RenveTec.exe; else xvfb-run -a mono RenveTec.exe; fi
