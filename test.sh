#!/usr/bin/env bash
# Builds the solution and runs the xunit tests under mono inside Xvfb; ends with "N passed, N failed".
set -euo pipefail
cd "$(dirname "$0")"
dotnet build TradEConnect.sln -c Debug -v q -nologo
runner=$(find "${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48" -name xunit.console.exe | head -n 1)
mkdir -p tests/results
set +e
MONO_IOMAP=all timeout 1800 xvfb-run -a -s "-screen 0 1280x1024x24" mono "$runner" \
  tests/TradEConnect.Tests/bin/Debug/net48/TradEConnect.Tests.dll -noshadow -xml tests/results/results.xml
rc=$?
set -e
[ -f tests/results/results.xml ] || { echo "0 passed, 1 failed"; exit 1; }
total=$(grep -o 'total="[0-9]*"' tests/results/results.xml | head -n 1 | grep -o '[0-9]*')
failed=$(grep -o 'failed="[0-9]*"' tests/results/results.xml | head -n 1 | grep -o '[0-9]*')
skipped=$(grep -o 'skipped="[0-9]*"' tests/results/results.xml | head -n 1 | grep -o '[0-9]*')
errors=$(grep -o 'errors="[0-9]*"' tests/results/results.xml | head -n 1 | grep -o '[0-9]*')
echo "$((total - failed - skipped)) passed, $((failed + errors)) failed"
[ "$rc" -eq 0 ] && [ "$failed" -eq 0 ] && [ "$errors" -eq 0 ]
