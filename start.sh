#!/usr/bin/env bash
# Starts the CAD host stand-in with the add-in loaded (builds first if needed).
# Arguments go to the host: --select <face-or-feature> ... --run <Command> ... --exit
set -euo pipefail
cd "$(dirname "$0")"
[ -f bin/SolidWorks.exe ] && [ -f bin/VESTMDTools980.dll ] || dotnet build VESTMDTools980/VESTMDTools980.vbproj -nologo -v quiet -clp:ErrorsOnly
export MONO_IOMAP=all
if [ -z "${DISPLAY:-}" ]; then
  exec xvfb-run -a mono bin/SolidWorks.exe bin/VESTMDTools980.dll "$@"
fi
exec mono bin/SolidWorks.exe bin/VESTMDTools980.dll "$@"
