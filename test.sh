#!/bin/bash
# Builds the whole solution into out/ and runs every test assembly under Mono.
set -eo pipefail
cd "$(dirname "$0")"
dotnet build eDocArrangement2.sln -nologo -v q -clp:NoSummary
export MONO_IOMAP=all
# The window programs' tests need an X display: start Xvfb where there is none.
if [ -z "${DISPLAY:-}" ] && command -v Xvfb > /dev/null; then
  Xvfb :99 -screen 0 1280x1024x24 -nolisten tcp > /dev/null 2>&1 &
  XVFB_PID=$!; trap 'kill $XVFB_PID 2> /dev/null || true' EXIT
  export DISPLAY=:99; sleep 1
fi
XUNIT="${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe"
# One Mono process per test assembly: their native libraries (PDFium, ONNX Runtime, SQLite, libgdiplus) stay apart.
rc=0
rm -f out/test-results-*.xml
for t in CSharp.Tests VB.Tests; do
  mono "$XUNIT" "out/$t.dll" -xml "out/test-results-$t.xml" -noshadow -parallel none || rc=1
done
python3 - <<'PY'
import xml.etree.ElementTree as E
import glob
a = [x for f in glob.glob("out/test-results-*.xml") for x in E.parse(f).getroot().iter("assembly")]
p = sum(int(x.get("passed", 0)) for x in a); f = sum(int(x.get("failed", 0)) for x in a); s = sum(int(x.get("skipped", 0)) for x in a)
print(f"{p} passed, {f} failed, {s} skipped")
PY
exit $rc
