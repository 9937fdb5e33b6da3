#!/usr/bin/env bash
# Starts the SQL Server stand-in (if nothing listens on the port yet), installs FastFinderCommons.dll where the add-in
# looks for it (beside the host's executable: under Mono the mono binary's folder) and runs the host example with FFedge:
#   scripts/start-host.sh <document file> [command ids | inplace ...]
set -uo pipefail
cd "$(dirname "$0")/.."
export MONO_IOMAP=all
source scripts/sqlserver.sh
cp bin/FastFinderCommons.dll "$(dirname "$(readlink -f "$(command -v mono)")")/"
if [ -n "${DISPLAY:-}" ]; then exec mono bin/SolidEdgeHost.exe "$@"; else exec xvfb-run -a mono bin/SolidEdgeHost.exe "$@"; fi
