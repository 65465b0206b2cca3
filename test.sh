#!/usr/bin/env bash
# Builds the solution and runs every test under Mono, with Xvfb as the display.
set -euo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all
# The desktop's "open with" stand-in and the folder it records opened files in.
export PATH="$PWD/stubs/desktop:$PATH"
mkdir -p stubs/desktop/bin
gcc -shared -fPIC -O2 -o stubs/desktop/bin/libshellexec.so stubs/desktop/shellexec.c -ldl
export LD_PRELOAD="$PWD/stubs/desktop/bin/libshellexec.so"
export SYTAZO_OPENED="${SYTAZO_OPENED:-${TMPDIR:-/tmp}/SytaZo.opened}"
# The stand-in for vbnc, the Visual Basic compiler that Mono runs when a script is compiled.
export PATH="$PWD/stubs:$PATH"
xvfb-run -a -s "-screen 0 1280x1024x24" dotnet test SytaZo.slnx "$@"
