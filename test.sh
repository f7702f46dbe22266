#!/usr/bin/env bash
# Builds every project of the solution, then runs every test assembly on Mono under Xvfb.
set -eu
cd "$(dirname "$0")"
dotnet build Alrevan.sln -c Release -nologo -v q
runner="$HOME/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
export MONO_IOMAP=all
# A large nursery: few collections, so few finalizers, run while a test is drawing (see Session.Run).
export MONO_GC_PARAMS=nursery-size=256m
# A home of their own, as on a new machine: no folder remembered by an earlier run's file dialogs, an empty registry.
export HOME="$(mktemp -d)"
passed=0; failed=0; rc=0
for dll in $(find . -path '*Tests/bin/Release/net48/*Tests.dll' | sort); do
  out=$(mktemp)
  xvfb-run -a mono "$runner" "$dll" -noshadow 2>&1 | tee "$out" || rc=1
  p=$(sed -n 's/.*Total: \([0-9]*\), Errors: \([0-9]*\), Failed: \([0-9]*\), Skipped: \([0-9]*\).*/\1 \2 \3 \4/p' "$out" | tail -1)
  if [ -z "$p" ]; then rc=1; failed=$((failed+1)); else
    set -- $p; passed=$((passed+$1-$2-$3-$4)); failed=$((failed+$2+$3)); fi
  rm -f "$out"
done
echo "$passed passed, $failed failed"
[ "$failed" -eq 0 ] && exit $rc || exit 1
