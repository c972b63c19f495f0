#!/usr/bin/env bash
# Builds every project of the three parts and runs all tests under Mono.
set -euo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all
dotnet build CALNEVIO.sln -nologo -v:q -clp:NoSummary
runner=$(ls ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe)
status=0
log=$(mktemp)
for dll in tests/*/bin/*/Debug/*.Tests.dll; do
  dir=$(dirname "$dll")
  # System.Data.SQLite needs its native part beside the assemblies under Mono
  cp -f ~/.nuget/packages/stub.system.data.sqlite.core.netstandard/1.0.119/runtimes/linux-x64/native/SQLite.Interop.dll "$dir/" 2>/dev/null || true
  if [ -z "${DISPLAY:-}" ] && command -v xvfb-run >/dev/null; then
    xvfb-run -a mono "$runner" "$dll" -noappdomain -parallel none | tee -a "$log" || status=1
  else
    mono "$runner" "$dll" -noappdomain -parallel none | tee -a "$log" || status=1
  fi
done
# one plain closing line for all test assemblies
grep -oE 'Total: [0-9]+, Errors: [0-9]+, Failed: [0-9]+, Skipped: [0-9]+' "$log" | awk -F'[:,] *' \
  '{t+=$2; e+=$4; f+=$6; s+=$8} END {printf "tests: %d passed, %d failed, %d skipped\n", t-e-f-s, f+e, s}'
exit $status
