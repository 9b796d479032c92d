#!/usr/bin/env bash
# Builds every project and runs every test under Mono. Windows Forms needs a display: without
# one, this runs itself again under a virtual X server (xvfb-run).
set -euo pipefail
cd "$(dirname "$0")"
if [ -z "${DISPLAY:-}" ]; then
  exec xvfb-run -a -s "-screen 0 1280x1024x24" "$0" "$@"
fi
export MONO_IOMAP=all
dotnet test B1Forms.sln "$@"
