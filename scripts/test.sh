#!/bin/bash
# Builds BRINOVAN and its tests, starts the program (scripts/start.sh: database, ODBC, web server),
# runs the xunit tests under Mono and prints a last line "N passed, N failed".
# BRINOVAN_KEEP_RUNNING=1 leaves the program running afterwards.
set -uo pipefail
ROOT="$(cd "$(dirname "${BASH_SOURCE[0]}")/.." && pwd)"
cd "$ROOT"
dotnet build -nologo -v q src/BRINOVAN.vbproj || exit 1
dotnet build -nologo -v q stubs/LHA32/LHA32.vbproj || exit 1
dotnet build -nologo -v q tests/BRINOVAN.Tests/BRINOVAN.Tests.vbproj || exit 1
"$ROOT/scripts/start.sh" || exit 1
[ "${BRINOVAN_KEEP_RUNNING:-0}" = 1 ] || trap '"$ROOT/scripts/stop.sh" >/dev/null 2>&1' EXIT

export ODBCINI="${BRINOVAN_RUN:-$ROOT/run}/odbc.ini"
export BRINOVAN_URL="http://127.0.0.1:${BRINOVAN_HTTP_PORT:-8080}"
export MONO_IOMAP=all
RUNNER="$(ls -d "${NUGET_PACKAGES:-$HOME/.nuget/packages}"/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe)"
OUT="${BRINOVAN_RUN:-$ROOT/run}/test-output.txt"
mono "$RUNNER" "$ROOT/tests/BRINOVAN.Tests/bin/Debug/net48/BRINOVAN.Tests.dll" -parallel none "$@" 2>&1 | tee "$OUT"
summary="$(grep -E "Total: [0-9]+, Errors: [0-9]+, Failed: [0-9]+, Skipped: [0-9]+" "$OUT" | tail -1)"
total="$(sed -E 's/.*Total: ([0-9]+).*/\1/' <<<"$summary")"
errors="$(sed -E 's/.*Errors: ([0-9]+).*/\1/' <<<"$summary")"
failed="$(sed -E 's/.*Failed: ([0-9]+).*/\1/' <<<"$summary")"
skipped="$(sed -E 's/.*Skipped: ([0-9]+).*/\1/' <<<"$summary")"
if [ -z "$summary" ]; then echo "0 passed, 1 failed"; exit 1; fi
failed=$((failed + errors))
echo "$((total - failed - skipped)) passed, $failed failed"
[ "$failed" = 0 ] && [ "$total" -gt 0 ]
