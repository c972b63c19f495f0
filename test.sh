#!/usr/bin/env bash
# Builds every project of the three parts and runs all tests under Mono.
set -euo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all
# libgdiplus now and then ends a run with a double free when fonts are freed; without gdb
# backtraces Mono's crash report does not hang; a run that wrote its whole report before such a
# crash keeps the report's result, and any other run ended by a signal is tried once more below
export MONO_DEBUG=no-gdb-backtrace
dotnet build CALNEVIO.sln -nologo -v:q -clp:NoSummary
runner=$(ls ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe)
status=0
log=$(mktemp)
for dll in tests/*/bin/*/Debug/*.Tests.dll; do
  dir=$(dirname "$dll")
  # System.Data.SQLite needs its native part beside the assemblies under Mono
  cp -f ~/.nuget/packages/stub.system.data.sqlite.core.netstandard/1.0.119/runtimes/linux-x64/native/SQLite.Interop.dll "$dir/" 2>/dev/null || true
  xvfb=()
  [ -z "${DISPLAY:-}" ] && command -v xvfb-run >/dev/null && xvfb=(xvfb-run -a)
  for try in 1 2; do
    rc=0
    rm -f "$log.xml"
    "${xvfb[@]}" timeout -s KILL 1800 mono "$runner" "$dll" -noappdomain -parallel none -xml "$log.xml" | tee "$log.try" || rc=${PIPESTATUS[0]}
    if [ "$rc" -ge 128 ] && grep -q '</assemblies>' "$log.xml" 2>/dev/null; then
      echo "test run ended by a signal (exit $rc) after its report was written"
      rc=0
      grep -qE '(failed|errors)="[1-9]' "$log.xml" && rc=1
    fi
    [ "$rc" -lt 128 ] && break
    echo "test run ended by a signal (exit $rc), trying once more"
  done
  cat "$log.try" >> "$log"
  [ "$rc" -eq 0 ] || status=1
done
# one plain closing line for all test assemblies
grep -oE 'Total: [0-9]+, Errors: [0-9]+, Failed: [0-9]+, Skipped: [0-9]+' "$log" | awk -F'[:,] *' \
  '{t+=$2; e+=$4; f+=$6; s+=$8} END {printf "tests: %d passed, %d failed, %d skipped\n", t-e-f-s, f+e, s}'
exit $status
