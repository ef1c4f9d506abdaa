#!/bin/bash
# Builds everything and runs every test assembly under Mono, with a display (Xvfb when none
# is set), a scratch home (Mono's HKCU registry) and a scratch HKLM registry store.
set -e
cd "$(dirname "$0")/.."
dotnet build MBComm.sln -nologo -v q
runner="$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
scratch=$(mktemp -d)
export HOME=$scratch/home MONO_REGISTRY_PATH=$scratch/registry MONO_IOMAP=all
mkdir -p "$HOME" "$MONO_REGISTRY_PATH"
if [ -z "$DISPLAY" ]; then
    Xvfb :93 -screen 0 1280x1024x24 >/dev/null 2>&1 & xvfb=$!
    export DISPLAY=:93
    sleep 1
fi
status=0
for dll in MBUtils/tests/bin/Debug/net48/MBUtils.Tests.dll MBComm/tests/bin/Debug/net48/MBComm.Tests.dll; do
    [ -f "$dll" ] || { echo "missing $dll"; status=1; continue; }
    (cd "$(dirname "$dll")" && LD_PRELOAD=$OLDPWD/MBComm/src/bin/Debug/net48/libptymodem.so mono "$runner" "$(basename "$dll")" -noshadow -parallel none -xml "$scratch/$(basename "$dll").xml") || status=1
done
[ -n "$xvfb" ] && kill $xvfb
# One closing line for all assemblies: N passed, N failed.
python3 - "$scratch" <<'PY'
import glob, sys, xml.etree.ElementTree as ET
p = s = 0
f = 2 - len(glob.glob(sys.argv[1] + "/*.xml"))  # a runner that crashed left no report
for x in glob.glob(sys.argv[1] + "/*.xml"):
    for a in ET.parse(x).getroot().iter("assembly"):
        p += int(a.get("passed")); f += int(a.get("failed")) + int(a.get("errors", 0)); s += int(a.get("skipped"))
print(f"{p} passed, {f} failed, {s} skipped")
PY
rm -rf "$scratch"
exit $status
