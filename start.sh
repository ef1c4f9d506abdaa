#!/bin/bash
# Starts MB-Comm under Mono as its users run it here: the device stand-in on a pseudo-terminal
# (listed in the Mono registry as a serial port) and on TCP port 1944 for the internet route,
# the Mimic stand-in on a second pseudo-terminal (its pid printed: `kill -USR1 <pid>` presses
# its Send key), the config-server stand-in as the program's HTTP proxy, then the program.
# Needs a display: run it from a desktop, or as `xvfb-run -a ./start.sh`. Extra arguments go to
# the device stand-in (see stubs/device/device.py --help), e.g. `./start.sh --mode program-software`.
cd "$(dirname "$0")"
bin=MBComm/src/bin/Debug/net48
[ -f $bin/MBComm.exe ] || dotnet build MBComm.sln -nologo -v q || exit 1
export MONO_REGISTRY_PATH=${MONO_REGISTRY_PATH:-$HOME/.mb-comm/registry} MONO_IOMAP=all
mkdir -p "$MONO_REGISTRY_PATH"
python3 stubs/device/device.py --tcp 1944 "$@" & device=$!
python3 stubs/device/device.py --mimic & mimic=$!
echo "Mimic stand-in: pid $mimic; press its Send key with: kill -USR1 $mimic"
python3 stubs/configserver/configserver.py --port 18080 --mbcomm-port 1944 --quiet & config=$!
trap 'kill $device $mimic $config 2>/dev/null' EXIT
http_proxy=http://127.0.0.1:18080 LD_PRELOAD=$PWD/$bin/libptymodem.so mono $bin/MBComm.exe
