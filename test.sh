#!/usr/bin/env bash
# The one test command: installs and builds everything (setup.sh), starts the site's services,
# runs every test project and ends with a line "N passed, N failed".
set -u
cd "$(dirname "$0")"
bash setup.sh || { echo "0 passed, 1 failed"; exit 1; }
export MONO_IOMAP=all
bash start-site.sh || { echo "0 passed, 1 failed"; exit 1; }
trap 'bash start-site.sh stop >/dev/null 2>&1' EXIT
pass=0; fail=0
for t in tests/*.Tests; do
  out=$(timeout 1200 xvfb-run -a dotnet test "$t" -nologo 2>&1)
  echo "$out" | grep -E "^\s*(Failed|Passed|Skipped) |error|Error Message|Total tests|Passed!|Failed!" | head -100
  line=$(echo "$out" | grep -E "(Passed|Failed)! +- +Failed: " | tail -1)
  if [ -z "$line" ]; then echo "$t: no result"; fail=$((fail+1)); continue; fi
  f=$(echo "$line" | sed -E 's/.*Failed: +([0-9]+).*/\1/'); p=$(echo "$line" | sed -E 's/.*Passed: +([0-9]+).*/\1/')
  pass=$((pass+p)); fail=$((fail+f))
done
echo "$pass passed, $fail failed"
[ "$fail" -eq 0 ]
