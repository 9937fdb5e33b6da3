#!/usr/bin/env bash
# Runs all tests: starts the SQL Server stand-in on port FF_PORT (default 1433), runs the xunit tests under Mono and Xvfb,
# stops the stand-in and prints "N passed, N failed". Expects a built tree (dotnet build FF.sln).
# The tests run with a HOME of their own, so the settings they write (the server name) leave the user's as they were.
set -uo pipefail
cd "$(dirname "$0")/.."
export MONO_IOMAP=all
# The add-in looks for FastFinderCommons.dll beside the host's executable (under Mono: the mono binary's folder).
cp bin/FastFinderCommons.dll "$(dirname "$(readlink -f "$(command -v mono)")")/"
port=${FF_PORT:-1433}
data=$(mktemp -d /tmp/ff-sqldata.XXXX)
mono bin/SqlServerStandIn.exe --port "$port" --data "$data" >"$data/server.log" 2>&1 &
server=$!
home=$(mktemp -d /tmp/ff-home.XXXX)
trap 'kill $server 2>/dev/null; rm -rf "$data" "$home"' EXIT
for i in $(seq 1 100); do (exec 3<>/dev/tcp/127.0.0.1/$port) 2>/dev/null && break; sleep 0.2; done
export FF_SQLSERVER="localhost,$port"
runner=$(ls ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe)
HOME=$home xvfb-run -a mono "$runner" bin/FFTests.dll -parallel none -noshadow "$@" | tee /tmp/ff-xunit.log
rc=${PIPESTATUS[0]}
summary=$(grep -E 'Total: [0-9]+' /tmp/ff-xunit.log | tail -1)
total=$(echo "$summary" | sed -E 's/.*Total: ([0-9]+).*/\1/')
failed=$(echo "$summary" | sed -E 's/.*Failed: ([0-9]+).*/\1/')
errors=$(echo "$summary" | sed -E 's/.*Errors: ([0-9]+).*/\1/')
skipped=$(echo "$summary" | sed -E 's/.*Skipped: ([0-9]+).*/\1/')
if [ -z "$summary" ]; then echo "0 passed, 1 failed"; exit 1; fi
failed=$((failed + errors))
echo "$((total - failed - skipped)) passed, $failed failed"
[ "$rc" -eq 0 ] && [ "$failed" -eq 0 ] && [ "$total" -gt 0 ]
