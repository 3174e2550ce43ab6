#!/usr/bin/env bash
# Builds every part of the suite and runs the tests under Mono; ends on "N passed, N failed".
set -o pipefail
cd "$(dirname "$0")"
dotnet build Suite.slnx -nologo -v:q -clp:ErrorsOnly || exit 1
runner=$(ls -d "${NUGET_PACKAGES:-$HOME/.nuget/packages}"/nunit.consolerunner/3.16.3/tools/nunit3-console.exe)
export MONO_IOMAP=all
out=tests/bin/Debug/TestResult.txt
# The tests start the program and players; player searches broadcast on every interface, so the
# tests run in a network namespace of their own that has only loopback (this needs root).
ns=qstest$$
ip netns add $ns && ip netns exec $ns ip link set lo up || { echo "test.sh: needs root and iproute2 for its network namespace"; exit 1; }
ip netns exec $ns xvfb-run -a -s "-screen 0 1280x1024x24" mono "$runner" tests/bin/Debug/Tests.dll --noresult --labels=Before --work=tests/bin/Debug "$@" 2>&1 | tee "$out"
rc=${PIPESTATUS[0]}
ip netns del $ns
line=$(grep -m1 "Test Count:" "$out")
passed=$(sed -n 's/.*Passed: \([0-9]*\).*/\1/p' <<<"$line")
failed=$(sed -n 's/.*Failed: \([0-9]*\).*/\1/p' <<<"$line")
echo "${passed:-0} passed, ${failed:-0} failed"
[ "$rc" = 0 ] && [ -n "$line" ] && [ "${failed:-1}" = 0 ]
