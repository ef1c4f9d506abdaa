#!/bin/bash
# Starts MB-Comm under Mono as its users run it here: the device stand-in on a pseudo-terminal
# (listed in the Mono registry as a serial port), then the program. Needs a display: run it
# from a desktop, or as `xvfb-run -a ./start.sh`. Extra arguments go to the device stand-in
# (see stubs/device/device.py --help), e.g. `./start.sh --mode program-software`.
cd "$(dirname "$0")"
bin=002_MBComm/src/bin/Debug/net48
[ -f $bin/MBComm.exe ] || dotnet build MBComm.sln -nologo -v q || exit 1
export MONO_REGISTRY_PATH=${MONO_REGISTRY_PATH:-$HOME/.mb-comm/registry} MONO_IOMAP=all
mkdir -p "$MONO_REGISTRY_PATH"
python3 stubs/device/device.py "$@" & device=$!
trap 'kill $device 2>/dev/null' EXIT
LD_PRELOAD=$PWD/$bin/libptymodem.so mono $bin/MBComm.exe
