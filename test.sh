#!/usr/bin/env bash
# Builds every project of Limit.slnx, then runs each test project listed there under Mono (inside
# Xvfb, for the forms) with the xunit console runner copied beside it. Exits non-zero on any failure.
set -uo pipefail
cd "$(dirname "$0")"
dotnet build Limit.slnx -nologo -v q -clp:ErrorsOnly || exit 1
export MONO_IOMAP=all
status=0
out=$(mktemp -d)
for proj in $(grep -o 'tests/[^"]*\.vbproj' Limit.slnx); do
  name=$(basename "$proj" .vbproj)
  (cd "$(dirname "$proj")/bin/Debug/net48" && timeout 900 xvfb-run -a mono xunit.console.exe "$name.dll" -parallel none) \
    > "$out/$name.log" 2>&1 || status=1
  cat "$out/$name.log"
done
# Stand-ins that a test run left behind.
pkill -f 'SqlServer.exe --port 0' 2>/dev/null; pkill -f 'LimitServer.exe PORT=' 2>/dev/null
cat "$out"/*.log | grep -E "Total: [0-9]+" | sed -E 's/.*Total: ([0-9]+), Errors: ([0-9]+), Failed: ([0-9]+).*/\1 \2 \3/' \
  | awk '{t+=$1; f+=$2+$3} END {print t-f " passed, " f " failed"}'
[ "$(grep -c 'Total:' "$out"/*.log | awk -F: '{s+=$NF} END {print s}')" -eq "$(grep -o 'tests/[^"]*\.vbproj' Limit.slnx | wc -l)" ] || status=1
rm -rf "$out"
exit $status
