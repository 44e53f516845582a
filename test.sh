#!/usr/bin/env bash
# Builds every project of Limit.slnx, then runs each test project under Mono (inside Xvfb, for
# the forms) with the xunit console runner copied beside it. Exits non-zero on any failure.
set -uo pipefail
cd "$(dirname "$0")"
dotnet build Limit.slnx -nologo -v q -clp:ErrorsOnly || exit 1
export MONO_IOMAP=all
status=0
: > /tmp/limit-test-summary.txt
for proj in $(grep -o 'tests/[^"]*\.vbproj' Limit.slnx); do
  name=$(basename "$proj" .vbproj)
  (cd "$(dirname "$proj")/bin/Debug/net48" && timeout 900 xvfb-run -a mono xunit.console.exe "$name.dll" -parallel none) 2>&1 \
    | tee -a /tmp/limit-test-summary.txt || status=1
done
grep -E "Total: [0-9]+" /tmp/limit-test-summary.txt | sed -E 's/.*Total: ([0-9]+), Errors: ([0-9]+), Failed: ([0-9]+).*/\1 \2 \3/' \
  | awk '{t+=$1; f+=$2+$3} END {print t-f " passed, " f " failed"; exit (f>0)}' || status=1
exit $status
