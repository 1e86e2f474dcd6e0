#!/bin/bash
# Builds the program and its tests, then runs the tests under Mono and Xvfb.
# Prints "N passed, N failed" and exits non-zero when a test fails.
set -e
cd "$(dirname "$0")/.."
dotnet build tests/Replay.Tests -nologo -v q -clp:NoSummary
# The Firebird server on 127.0.0.1:3050 (SYSDBA/masterkey) for the data source tests.
if [ -x /usr/sbin/fbguard ] && ! (exec 3<>/dev/tcp/127.0.0.1/3050) 2>/dev/null; then
  mkdir -p /run/firebird3.0 && chown firebird:firebird /run/firebird3.0
  runuser -u firebird -- /usr/sbin/fbguard -daemon -forever
  for i in $(seq 30); do (exec 3<>/dev/tcp/127.0.0.1/3050) 2>/dev/null && break; sleep 1; done
fi
runner=$(ls -d ~/.nuget/packages/nunit.consolerunner/3.16.3/tools)/nunit3-console.exe
export HOME=$(mktemp -d) MONO_IOMAP=all
set +e
xvfb-run -a mono "$runner" tests/Replay.Tests/bin/Debug/net48/Replay.Tests.dll --noresult --inprocess "$@" | tee "$HOME/out.txt"
line=$(grep -m1 "Test Count:" "$HOME/out.txt")
passed=$(echo "$line" | sed -n 's/.*Passed: \([0-9]*\).*/\1/p')
failed=$(echo "$line" | sed -n 's/.*Failed: \([0-9]*\).*/\1/p')
echo "${passed:-0} passed, ${failed:-0} failed"
# Judged by the summary: Mono may crash while the runner shuts down after it has printed it.
[ "${failed:-1}" -eq 0 ] && [ "${passed:-0}" -gt 0 ]
