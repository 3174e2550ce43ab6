#!/usr/bin/env bash
# Builds every part of the suite and runs the tests under Mono; ends on "N passed, N failed".
# Arguments are handed to the NUnit console (e.g. --where "class =~ PublishingTests") and run once.
set -o pipefail
cd "$(dirname "$0")"
dotnet build Suite.slnx -nologo -v:q -clp:ErrorsOnly || exit 1
runner=$(ls -d "${NUGET_PACKAGES:-$HOME/.nuget/packages}"/nunit.consolerunner/3.16.3/tools/nunit3-console.exe)
export MONO_IOMAP=all
out=tests/bin/Debug/TestResult.txt
: > "$out"
# The tests start the program and players; player searches broadcast on every interface, so the
# tests run in a network namespace of their own that has only loopback (this needs root).
ns=qstest$$
ip netns add $ns && ip netns exec $ns ip link set lo up || { echo "test.sh: needs root and iproute2 for its network namespace"; exit 1; }
run() {
  ip netns exec $ns xvfb-run -a -s "-screen 0 1280x1024x24" mono "$runner" tests/bin/Debug/Tests.dll --noresult --labels=Before --work=tests/bin/Debug "$@" 2>&1 | tee -a "$out"
  [ "${PIPESTATUS[0]}" = 0 ] || rc=1
}
rc=0
if [ $# -gt 0 ]; then
  run "$@"
else
  # The program starts once per test process, so each fixture that drives it gets a process and a
  # program of its own.
  programs=$(grep -l "ProgramHost.Start()" tests/*Tests.vb | xargs -n1 basename | sed 's/\.vb$//')
  run --where "$(for c in $programs; do printf 'class !~ %s\n' "$c"; done | paste -sd'&' | sed 's/&/ \&\& /g')"
  for c in $programs; do run --where "class =~ $c"; done
fi
ip netns del $ns
passed=$(awk -F'Passed: ' '/Test Count:/ {split($2, a, ","); n += a[1]; seen = 1} END {if (seen) print n}' "$out")
failed=$(awk -F'Failed: ' '/Test Count:/ {split($2, a, ","); n += a[1]} END {print n + 0}' "$out")
echo "${passed:-0} passed, ${failed:-0} failed"
[ "$rc" = 0 ] && [ -n "$passed" ] && [ "${failed:-1}" = 0 ]
