#!/bin/bash
# Builds the whole suite (native stand-ins, every part in Suite.slnx, the tests), starts MariaDB and
# runs every test under Mono inside Xvfb. Prints "N passed, N failed" last; exits non-zero on failure.
set -euo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all FONTCONFIG_FILE=$PWD/stubs/fonts.conf
for lib in stubs/ProEasy stubs/Win32; do
  [ -f "$lib/Makefile" ] && make -s -C "$lib"
done
dotnet build Suite.slnx -v q -nologo
bash stubs/mariadb/start.sh
runner=$(ls ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe)
rm -rf TestResults && mkdir TestResults
# one X server for every test assembly, on the first free display from :90 on; -noreset keeps it
# from regenerating when the last client leaves, which refused the next runner's connection
n=90; while [ -e /tmp/.X11-unix/X$n ] || [ -e /tmp/.X$n-lock ]; do n=$((n+1)); done
Xvfb :$n -screen 0 1280x1024x24 -nolisten tcp -noreset >/dev/null 2>&1 &
xvfb=$!
trap 'kill $xvfb 2>/dev/null' EXIT
for i in $(seq 50); do [ -e /tmp/.X11-unix/X$n ] && break; sleep 0.2; done
export DISPLAY=:$n
status=0
for dll in tests/*/bin/Debug/*.Tests.dll; do
  name=$(basename "$dll" .dll)
  # one runner per assembly, each bounded in time; Mono now and then hangs while unloading a
  # WinForms test domain after the tests finished, so an assembly that left no result runs again
  for try in 1 2; do
    rc=0
    timeout 300 mono "$runner" "$dll" -noshadow -parallel none -xml "TestResults/$name.xml" || rc=$?
    [ -f "TestResults/$name.xml" ] && break
    echo "$name: no result (exit $rc), try $try"
  done
  [ -f "TestResults/$name.xml" ] && [ $rc -eq 0 ] || status=1
done
python3 - <<'PY'
import xml.etree.ElementTree as ET
import glob
r = [ET.parse(f).getroot() for f in glob.glob("TestResults/*.xml")]
p = sum(int(a.get("passed", 0)) for x in r for a in x.iter("assembly"))
f = sum(int(a.get("failed", 0)) + int(a.get("errors", 0)) for x in r for a in x.iter("assembly"))
s = sum(int(a.get("skipped", 0)) for x in r for a in x.iter("assembly"))
print(f"{p} passed, {f} failed, {s} skipped")
PY
exit $status
