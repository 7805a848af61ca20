#!/usr/bin/env bash
# Builds the program, its stand-ins and the tests, then runs the tests under Mono and Xvfb.
set -euo pipefail
cd "$(dirname "$0")"
dotnet build SoldaBex.slnx -nologo -v q
cd tests/bin
# The summary decides the result; the time limit only ends a run that would not exit after it.
# A home of its own: Mono's dialogs keep their last folder there, and a run starts as on a new machine.
HOME=$(mktemp -d) MONO_IOMAP=all LANG=C timeout --kill-after=10 1800 xvfb-run -a -s "-screen 0 1600x1200x24" \
  mono xunit.console.exe SoldaBex.Tests.dll -parallel none -noshadow -noappdomain | tee xunit.log || true
# The closing line that CI reads: N passed, N failed.
summary=$(grep -Eo 'Total: [0-9]+, Errors: [0-9]+, Failed: [0-9]+, Skipped: [0-9]+' xunit.log | tail -1)
[ -n "$summary" ] || { echo "xunit: no summary"; exit 1; }
echo "$summary" | awk -F'[:,] *' '{ print "xunit: " $2-$4-$6-$8 " passed, " $4+$6 " failed, " $8 " skipped"; exit ($4+$6 > 0) }'
