#!/usr/bin/env bash
# Builds VelsaTo.sln and runs every test assembly under tests/ with xunit.runner.console under Mono.
# Prints one closing line "N passed, N failed" summed over all assemblies; exits non-zero on a
# build error or any failed test.
set -uo pipefail
cd "$(dirname "$0")/.."
dotnet build VelsaTo.sln -c Release -nologo -v q -clp:ErrorsOnly || { echo "0 passed, 1 failed"; exit 1; }
# The console runner is copied beside each test assembly, so the program's base folder is the test's own
# bin folder (as it is the program's folder on a real install).
runner_dir="${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48"
export MONO_IOMAP=all
if [ -z "${DISPLAY:-}" ]; then
  Xvfb :97 -screen 0 1280x1024x24 >/dev/null 2>&1 &
  xvfb_pid=$!
  trap 'kill $xvfb_pid 2>/dev/null' EXIT
  export DISPLAY=:97
  sleep 1
fi
passed=0; failed=0; rc=0
for dll in tests/*.Tests/bin/Release/*.Tests.dll; do
  [ -f "$dll" ] || continue
  cp -n "$runner_dir"/xunit* "$(dirname "$dll")"/
  out=$(cd "$(dirname "$dll")" && mono xunit.console.exe "$(basename "$dll")" -noappdomain -parallel none 2>&1); code=$?
  echo "$out"
  line=$(echo "$out" | grep -Eo 'Total: [0-9]+, Errors: [0-9]+, Failed: [0-9]+, Skipped: [0-9]+' | tail -1)
  if [ -z "$line" ]; then failed=$((failed + 1)); rc=1; echo "no result from $dll"; continue; fi
  read -r t e f s <<<"$(echo "$line" | grep -Eo '[0-9]+' | tr '\n' ' ')"
  passed=$((passed + t - f - s)); failed=$((failed + f + e))
  [ "$code" -eq 0 ] && [ "$f" -eq 0 ] && [ "$e" -eq 0 ] || rc=1
done
echo "$passed passed, $failed failed"
exit $rc
