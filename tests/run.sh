#!/usr/bin/env bash
# Builds the library, the program and the tests, then runs the tests under Mono (Xvfb for the forms).
# Ends with the plain line "N passed, N failed".
set -euo pipefail
cd "$(dirname "$0")/.."
dotnet build tests/Draw3dTests/Draw3dTests.vbproj -c Release -nologo -v q
out=tests/Draw3dTests/bin/Release/net48
runner="$HOME/.nuget/packages/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe"
rm -f "$out/results.xml"
# the program keeps its settings and documents under HOME: give the run a clean one
export HOME="$(mktemp -d)"
LANG=it_IT.UTF-8 MONO_IOMAP=all xvfb-run -a mono "$runner" "$out/Draw3dTests.dll" -noshadow -noappdomain -parallel none -xml "$out/results.xml" "$@" ||
    echo "runner exit code $?"
[ -f "$out/results.xml" ] || { echo "0 passed, 0 failed"; exit 1; }
# the counts come from the runner's XML; Mono may still fail while the runner exits (rc), after writing it
python3 - "$out/results.xml" <<'PY'
import sys, xml.etree.ElementTree as ET
a = ET.parse(sys.argv[1]).getroot().findall("assembly")
p = sum(int(x.get("passed", 0)) for x in a); f = sum(int(x.get("failed", 0)) + int(x.get("errors", 0)) for x in a)
print(f"{p} passed, {f} failed")
sys.exit(1 if f or not p else 0)
PY
