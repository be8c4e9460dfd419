#!/usr/bin/env bash
# Builds everything and runs all tests: the libraries' C# tests on .NET 10, the program's Visual Basic
# tests under Mono (windows under Xvfb). Ends with a line "N passed, N failed".
cd "$(dirname "$0")"
dotnet build ScanGW.slnx || exit 1
results="$(mktemp -d)"
# The program finds the sc.exe and cmd.exe stand-ins on PATH, as with start.sh.
export PATH="$PWD/stubs/bin:$PATH"
dotnet test LibraryTests/LibraryTests.csproj --no-build --logger "trx;LogFileName=$results/library.trx"
packages="$(dotnet nuget locals global-packages -l | sed 's/^[^:]*: *//')"
xvfb-run -a mono "$packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe" \
  ScanGWTests/bin/Debug/net48/ScanGWTests.exe -parallel none -noshadow -xml "$results/scangw.xml"
python3 - "$results" <<'PY'
import glob, sys, xml.etree.ElementTree as ET
passed = failed = 0
for trx in glob.glob(sys.argv[1] + "/*.trx"):
    counters = next(ET.parse(trx).iter("{http://microsoft.com/schemas/VisualStudio/TeamTest/2010}Counters"))
    passed += int(counters.get("passed")); failed += int(counters.get("total")) - int(counters.get("passed"))
if len(glob.glob(sys.argv[1] + "/*")) < 2:
    failed += 1  # a test run that wrote no results
for xml in glob.glob(sys.argv[1] + "/*.xml"):
    for assembly in ET.parse(xml).iter("assembly"):
        passed += int(assembly.get("passed")); failed += int(assembly.get("failed")) + int(assembly.get("errors", 0))
print(f"{passed} passed, {failed} failed")
sys.exit(1 if failed or passed == 0 else 0)
PY
