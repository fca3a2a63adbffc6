#!/usr/bin/env bash
# Builds the solution and runs the xunit tests under Mono and Xvfb; ends with "N passed, N failed".
set -uo pipefail
cd "$(dirname "$0")/.."
dotnet build renriZa.slnx -nologo -v q -clp:ErrorsOnly || exit 1
export MONO_IOMAP=all LANG=en_GB.UTF-8
runner="${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
rm -f bin/test-results.xml
xvfb-run -a -s "-screen 0 1280x1024x24" mono "$runner" bin/renriZa.Tests.dll -noshadow -parallel none -xml bin/test-results.xml "$@"
python3 - <<'PY'
import sys, xml.etree.ElementTree as ET
try:
    a = ET.parse("bin/test-results.xml").getroot().find("assembly")
    total, failed = int(a.get("total")), int(a.get("failed")) + int(a.get("errors", "0"))
except Exception as e:
    print("test run did not finish:", e); print("0 passed, 1 failed"); sys.exit(1)
print(f"{total - failed - int(a.get('skipped'))} passed, {failed} failed")
sys.exit(1 if failed or total == 0 else 0)
PY
