#!/bin/bash
# Builds the program and its tests, then runs the tests under Mono and Xvfb.
# Prints "N passed, N failed" and exits non-zero when a test fails.
set -e
cd "$(dirname "$0")/.."
dotnet build tests/Replay.Tests -nologo -v q -clp:NoSummary
runner=$(ls -d ~/.nuget/packages/nunit.consolerunner/3.16.3/tools)/nunit3-console.exe
export HOME=$(mktemp -d) MONO_IOMAP=all
export LD_LIBRARY_PATH=$(pwd)/src/lib${LD_LIBRARY_PATH:+:$LD_LIBRARY_PATH}
set +e
xvfb-run -a mono "$runner" tests/Replay.Tests/bin/Debug/net48/Replay.Tests.dll --noresult "$@" | tee "$HOME/out.txt"
rc=${PIPESTATUS[0]}
line=$(grep -m1 "Test Count:" "$HOME/out.txt")
passed=$(echo "$line" | sed -n 's/.*Passed: \([0-9]*\).*/\1/p')
failed=$(echo "$line" | sed -n 's/.*Failed: \([0-9]*\).*/\1/p')
echo "${passed:-0} passed, ${failed:-0} failed"
[ "$rc" -eq 0 ] && [ -n "$passed" ] && [ "$passed" -gt 0 ]
