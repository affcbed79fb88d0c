#!/usr/bin/env bash
# Installs what is missing, builds everything and runs the tests under Xvfb.
set -euo pipefail
cd "$(dirname "$0")/.."
bash setup.sh
packages=$(dotnet nuget locals global-packages --list | sed 's/^global-packages: //')
results=tests/VelleRel.Tests/bin/results.xml
rm -f "$results"
status=0
xvfb-run -a env MONO_IOMAP=all LC_ALL=en_US.ISO-8859-1 \
  mono "$packages/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe" \
  tests/VelleRel.Tests/bin/Debug/net48/VelleRel.Tests.dll -xml "$results" || status=$?
passed=$(grep -o 'passed="[0-9]*"' "$results" | head -1 | tr -dc 0-9)
failed=$(grep -o 'failed="[0-9]*"' "$results" | head -1 | tr -dc 0-9)
echo "${passed:-0} passed, ${failed:-0} failed"
exit $status
