#!/usr/bin/env bash
# Builds every project that compiles and runs both test suites under Mono; ends with "N passed, N failed".
set -u
cd "$(dirname "$0")"
export MONO_IOMAP=all
PROJECTS="tests/Impedance.Tests/Impedance.Tests.csproj tests/PHReport.Tests/PHReport.Tests.vbproj"
for p in $PROJECTS; do
  dotnet build "$p" -c Release -nologo -v q || { echo "0 passed, 1 failed"; exit 1; }
done
runner=$(ls ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe)
dlls="tests/Impedance.Tests/bin/Release/net48/Impedance.Tests.dll tests/PHReport.Tests/bin/Release/net48/PHReport.Tests.dll"
out=$(mktemp)
xvfb-run -a mono "$runner" $dlls -noshadow -parallel none 2>&1 | tee "$out"
status=${PIPESTATUS[0]}
total=$(grep -oP 'Total: *\K[0-9]+' "$out" | awk '{s+=$1} END {print s+0}')
failed=$(grep -oP 'Failed: *\K[0-9]+' "$out" | awk '{s+=$1} END {print s+0}')
errors=$(grep -oP 'Errors: *\K[0-9]+' "$out" | awk '{s+=$1} END {print s+0}')
skipped=$(grep -oP 'Skipped: *\K[0-9]+' "$out" | awk '{s+=$1} END {print s+0}')
failed=$((failed + ${errors:-0}))
echo "$((total - failed - skipped)) passed, $failed failed"
rm -f "$out"
[ "$status" -eq 0 ] && [ "$failed" -eq 0 ]
