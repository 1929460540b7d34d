#!/usr/bin/env bash
# Builds every project that compiles and runs both test suites under Mono; ends with "N passed, N failed".
set -u
cd "$(dirname "$0")"
export MONO_IOMAP=all
PROJECTS="tests/Impedance.Tests/Impedance.Tests.csproj tests/PHReport.Tests/PHReport.Tests.vbproj"
for p in $PROJECTS; do
  dotnet build "$p" -c Release -nologo -v q || { echo "0 passed, 1 failed"; exit 1; }
done
# The runner is copied next to each suite, so that the program's files the tests read lie in its StartupPath.
runner=$(dirname "$(ls ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe)")
out=$(mktemp)
# A home of their own: Mono keeps file-dialog state (the last folder) and its registry under it.
home=$(mktemp -d)
status=0
for suite in Impedance.Tests PHReport.Tests; do
  bin=tests/$suite/bin/Release/net48
  cp "$runner"/xunit.* "$bin"/
  HOME=$home timeout 1500 xvfb-run -a mono "$bin/xunit.console.exe" "$bin/$suite.dll" -noshadow -parallel none 2>&1 | tee -a "$out"
  [ "${PIPESTATUS[0]}" -eq 0 ] || status=1
done
total=$(grep -v 'GRAND' "$out" | grep -oP 'Total: *\K[0-9]+' | awk '{s+=$1} END {print s+0}')
failed=$(grep -oP 'Failed: *\K[0-9]+' "$out" | awk '{s+=$1} END {print s+0}')
errors=$(grep -oP 'Errors: *\K[0-9]+' "$out" | awk '{s+=$1} END {print s+0}')
skipped=$(grep -oP 'Skipped: *\K[0-9]+' "$out" | awk '{s+=$1} END {print s+0}')
failed=$((failed + ${errors:-0}))
echo "$((total - failed - skipped)) passed, $failed failed"
rm -rf "$out" "$home"
[ "$status" -eq 0 ] && [ "$failed" -eq 0 ]
