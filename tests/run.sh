#!/usr/bin/env bash
# Builds every part with the .NET SDK, then runs each test project's tests under Mono with xunit's console runner.
# Its last line is the totals: "N passed, N failed".
set -u
cd "$(dirname "$0")/.."
export MONO_IOMAP=all
bash tests/start-servers.sh
dotnet build Pelnera.slnx -nologo -v q -clp:ErrorsOnly || { echo "0 passed, 1 failed"; exit 1; }
runner=$(ls -d ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48)/xunit.console.exe
rm -rf tests/results; mkdir -p tests/results
# Mono's file dialog opens the folder it last recorded in ~/.mono/mwf_config; a folder since removed (an earlier
# checkout's) sends it to ~/Desktop, and a missing Desktop stops it on a message box that no test answers.
rm -f ~/.mono/mwf_config
# The README's LANG for the programs: zh-CN culture and UTF-8 text on the service link (.ci/run makes the locale).
export LANG=zh_CN.UTF-8
for dll in tests/*.Tests/bin/Debug/*.Tests.dll; do
  name=$(basename "$dll" .dll)
  # A second run only when the first wrote no results: under Mono, libgdiplus and X11 finalizers can abort the
  # process as the tests' domain unloads, after every test has finished (seen: GdipDeleteFont "double free").
  for try in 1 2; do
    (cd "$(dirname "$dll")" && timeout 900 xvfb-run -a mono "$runner" "$(basename "$dll")" -noshadow -parallel none -xml "../../../results/$name.xml")
    [ -s "tests/results/$name.xml" ] && break
  done
  [ -s "tests/results/$name.xml" ] || echo "$name" >> tests/results/missing.txt
done
python3 - <<'PY'
import glob, sys, xml.etree.ElementTree as ET
p = f = 0
try: f += len(open("tests/results/missing.txt").read().split())
except OSError: pass
for x in glob.glob("tests/results/*.xml"):
    for a in ET.parse(x).getroot().iter("assembly"):
        p += int(a.get("passed", 0)); f += int(a.get("failed", 0)) + int(a.get("errors", 0))
print(f"{p} passed, {f} failed")
sys.exit(1 if f or p == 0 else 0)
PY
