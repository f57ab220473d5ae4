#!/usr/bin/env bash
# The start command. Builds the MIDI device stand-in (stubs/winmm) when needed, makes the per-user
# Run key exist in Mono's registry (Windows always has it; SetStartup writes there on every save),
# points winmm.dll at the stand-in, then runs the given command, or else builds and runs the program.
# MIDI_STUB_DIR is the stand-in's hardware folder (default ~/.onair-midi-ports).
set -euo pipefail
stubs=$(cd "$(dirname "$0")" && pwd)
root=$(dirname "$stubs")
[ "$stubs/winmm/libwinmm.so" -nt "$stubs/winmm/winmm.c" ] ||
    gcc -shared -fPIC -O2 -o "$stubs/winmm/libwinmm.so" "$stubs/winmm/winmm.c" -lpthread
mkdir -p "$HOME/.mono/registry/CurrentUser/software/microsoft/windows/currentversion/run"
export LD_LIBRARY_PATH="$stubs/winmm${LD_LIBRARY_PATH:+:$LD_LIBRARY_PATH}"
export MIDI_STUB_DIR="${MIDI_STUB_DIR:-$HOME/.onair-midi-ports}"
mkdir -p "$MIDI_STUB_DIR"
if [ $# -gt 0 ]; then exec "$@"; fi
dotnet build "$root/src" --nologo -v q
exec mono "$root/src/bin/Debug/net48/OnAirMidihub.exe"
