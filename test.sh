#!/usr/bin/env bash
# Builds the solution and runs every test under Mono, with Xvfb as the display.
set -euo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all
export PATH="$PWD/stubs:$PATH"
xvfb-run -a -s "-screen 0 1280x1024x24" dotnet test SytaZo.slnx "$@"
