#!/bin/bash
# LanveVan ECU Updater (see README.md):
#   bash run.sh install   installs what a new Debian machine lacks (as root)
#   bash run.sh test      builds the program and runs the tests
#   bash run.sh           builds and starts the program with its stand-ins
set -e
cd "$(dirname "$0")"
ROOT=$PWD

if [ "$1" = install ]; then
    apt-get update
    DEBIAN_FRONTEND=noninteractive apt-get install -y --no-install-recommends \
        mono-complete xvfb socat gcc libc6-dev python3
    exit
fi

# /dev/ttyS0 is this machine's console. In a private mount namespace a sink (a pty whose other
# end only drains into /dev/null) stands in its place, so no byte the program sends can reach it.
if [ -z "$WELLANEX_NS" ]; then
    exec unshare --mount env WELLANEX_NS=1 bash "$0" "$@"
fi
RUN=$ROOT/stubs/bin/run
mkdir -p "$RUN"
PIDS=()
trap 'kill "${PIDS[@]}" 2>/dev/null || true' EXIT
waitfor() { for _ in $(seq 100); do [ -e "$1" ] && return; sleep 0.1; done; echo "no $1" >&2; exit 1; }
if [ -e /dev/ttyS0 ]; then
    socat -u pty,raw,echo=0,link="$RUN/console-sink" OPEN:/dev/null & PIDS+=($!)
    waitfor "$RUN/console-sink"
    mount --bind "$RUN/console-sink" /dev/ttyS0
fi

gcc -shared -fPIC -O2 -o "$RUN/ptyshim.so" stubs/ptyshim.c -ldl
export LD_PRELOAD=$RUN/ptyshim.so MONO_IOMAP=all
if [ -z "$DISPLAY" ]; then
    Xvfb -displayfd 3 -screen 0 1600x1100x24 -nolisten tcp 3>"$RUN/display" & PIDS+=($!)
    for _ in $(seq 100); do [ -s "$RUN/display" ] && break; sleep 0.1; done
    export DISPLAY=:$(cat "$RUN/display")
fi

if [ "$1" = test ]; then
    dotnet test tests/WellaNex.Tests.vbproj
    exit
fi

dotnet build src/WellaNex.vbproj
dotnet build stubs/Stubs.vbproj
STUBS=$ROOT/stubs/bin/Debug/net48/Stubs.exe
socat pty,raw,echo=0,link=/dev/ttyUSB0 pty,raw,echo=0,link="$RUN/ecu-port" & PIDS+=($!)
waitfor "$RUN/ecu-port"
mono "$STUBS" ecu "$RUN/ecu-port" stubs/ecu-data.txt & PIDS+=($!)
mono "$STUBS" web 8089 stubs/hexfiles & PIDS+=($!)
python3 -u -m smtpd -n -c DebuggingServer localhost:2525 & PIDS+=($!)
cd src/bin/Debug/net48
http_proxy=http://127.0.0.1:8089/ mono WellaNex.exe
