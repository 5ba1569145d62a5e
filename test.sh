#!/bin/bash
# Builds the whole solution into out/ and runs every test assembly under Mono.
set -eo pipefail
cd "$(dirname "$0")"
dotnet build eDocArrangement2.sln -nologo -v q -clp:NoSummary
export MONO_IOMAP=all
XUNIT="${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe"
TESTS=$(ls out/CSharp.Tests.dll out/VB.Tests.dll 2>/dev/null || true)
set +e
mono "$XUNIT" $TESTS -xml out/test-results.xml -noshadow -parallel none
rc=$?
set -e
python3 - <<'PY'
import xml.etree.ElementTree as E
r = E.parse("out/test-results.xml").getroot()
a = [x for x in r.iter("assembly")]
p = sum(int(x.get("passed", 0)) for x in a); f = sum(int(x.get("failed", 0)) for x in a); s = sum(int(x.get("skipped", 0)) for x in a)
print(f"{p} passed, {f} failed, {s} skipped")
PY
exit $rc
