#!/usr/bin/env bash
# Builds MiteDex, starts it (./start.sh) for the tests, runs the xunit tests under Mono, stops it,
# and exits with the tests' status.
set -uo pipefail
ROOT=$(cd "$(dirname "$0")" && pwd)
export MONO_IOMAP=all
mkdir -p "$ROOT/var/log"
"$ROOT/start.sh" >"$ROOT/var/log/start.log" 2>&1 &
started=$!
until grep -q "is running" "$ROOT/var/log/start.log"; do
    if ! kill -0 $started 2>/dev/null; then cat "$ROOT/var/log/start.log"; exit 1; fi
    sleep 1
done
dotnet test "$ROOT/tests/MiteDex.Tests.vbproj" -nologo 2>&1 | tee "$ROOT/var/log/test.log"
status=${PIPESTATUS[0]}
kill $started; wait $started 2>/dev/null
sed -n 's/.*Failed: *\([0-9]*\), Passed: *\([0-9]*\),.*/\2 passed, \1 failed/p' "$ROOT/var/log/test.log" | tail -1
exit $status
