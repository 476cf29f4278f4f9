#!/usr/bin/env bash
# Builds both parts and runs every test under Mono on a virtual screen; prints "N passed, N failed" at the end.
set -euo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all
nuget=$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')
runner="$nuget/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
out=$(mktemp -d)
dotnet build 002_KSS3/tests/KSS3.Tests.vbproj -nologo -v q
dotnet build 001_GrapeCity/tests/Part001.Tests.csproj -nologo -v q
dotnet build 001_GrapeCity/example/Part001.Example.csproj -nologo -v q
status=0
xvfb-run -a mono "$runner" 002_KSS3/tests/bin/Debug/KSS3.Tests.dll -noshadow -xml "$out/kss3.xml" || status=1
xvfb-run -a mono "$runner" 001_GrapeCity/tests/bin/Debug/net48/Part001.Tests.dll -noshadow -xml "$out/part001.xml" || status=1
mono 001_GrapeCity/example/bin/Debug/net48/Part001.Example.exe "$out/example" || status=1
python3 - "$out"/*.xml <<'PY'
import sys, xml.etree.ElementTree as ET
p = f = 0
for x in sys.argv[1:]:
    for a in ET.parse(x).getroot().iter("assembly"):
        p += int(a.get("passed")); f += int(a.get("failed")) + int(a.get("errors", 0))
print(f"{p} passed, {f} failed")
PY
exit $status
