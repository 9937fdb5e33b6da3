#!/usr/bin/env bash
# Starts the SQL Server stand-in (if nothing listens on the port yet), installs FastFinderCommons.dll where the add-in
# looks for it (beside the host's executable: under Mono the mono binary's folder) and runs the host example with FFedge:
#   scripts/start-host.sh <document file> [command ids...]
set -uo pipefail
cd "$(dirname "$0")/.."
export MONO_IOMAP=all
port=${FF_PORT:-1433}
data=${FF_DATA:-$HOME/.ff-sqldata}
mkdir -p "$data"
if ! (exec 3<>/dev/tcp/127.0.0.1/$port) 2>/dev/null; then
  mono bin/SqlServerStandIn.exe --port "$port" --data "$data" >"$data/server.log" 2>&1 &
  for i in $(seq 1 100); do (exec 3<>/dev/tcp/127.0.0.1/$port) 2>/dev/null && break; sleep 0.2; done
fi
cp bin/FastFinderCommons.dll "$(dirname "$(readlink -f "$(command -v mono)")")/"
if [ -n "${DISPLAY:-}" ]; then exec mono bin/SolidEdgeHost.exe "$@"; else exec xvfb-run -a mono bin/SolidEdgeHost.exe "$@"; fi
