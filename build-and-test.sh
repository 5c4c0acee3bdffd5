#!/usr/bin/env bash
# Builds every project of XPTrack.slnx and runs every test assembly under Mono and Xvfb.
# Ends with a line "N passed, N failed" and fails when a test fails.
set -uo pipefail
cd "$(dirname "$0")"
dotnet build XPTrack.slnx -nologo -v q -clp:ErrorsOnly || exit 1
runner=~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe
passed=0; failed=0; status=0
for proj in $(grep -oE '[^"]*Tests\.(cs|vb)proj' XPTrack.slnx); do
  name=$(basename "$proj"); dll="$(dirname "$proj")/bin/Debug/net48/${name%.*}.dll"
  out=$(MONO_IOMAP=all xvfb-run -a mono "$runner" "$dll" -parallel none -noshadow 2>&1) || status=1
  echo "$out"
  line=$(echo "$out" | grep -E "Total: [0-9]+, Errors: [0-9]+, Failed: [0-9]+" | tail -1)
  [ -n "$line" ] || { status=1; failed=$((failed + 1)); continue; }
  total=$(echo "$line" | sed -E 's/.*Total: ([0-9]+).*/\1/')
  fail=$(echo "$line" | sed -E 's/.*Failed: ([0-9]+).*/\1/')
  errs=$(echo "$line" | sed -E 's/.*Errors: ([0-9]+).*/\1/')
  skip=$(echo "$line" | sed -E 's/.*Skipped: ([0-9]+).*/\1/')
  passed=$((passed + total - fail - skip)); failed=$((failed + fail + errs))
done
echo "$passed passed, $failed failed"
[ "$status" -eq 0 ] && [ "$failed" -eq 0 ]
