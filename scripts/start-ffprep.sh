#!/usr/bin/env bash
# Starts the SQL Server stand-in (if nothing listens on the port yet) and then FFprep under Xvfb or the current display.
set -uo pipefail
cd "$(dirname "$0")/.."
export MONO_IOMAP=all
source scripts/sqlserver.sh
if [ -n "${DISPLAY:-}" ]; then exec mono bin/FFprep.exe "$@"; else exec xvfb-run -a mono bin/FFprep.exe "$@"; fi
