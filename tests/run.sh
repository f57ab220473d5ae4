#!/usr/bin/env bash
# The test command: installs what a fresh machine lacks (Mono with WinForms, Xvfb), then runs the
# tests on the MIDI device stand-in (stubs/run.sh), under Xvfb when there is no display.
set -euo pipefail
root=$(cd "$(dirname "$0")/.." && pwd)
if ! command -v mono >/dev/null || ! command -v xvfb-run >/dev/null || [ ! -e /usr/lib/mono/4.5/System.Windows.Forms.dll ]; then
    apt-get update -q
    DEBIAN_FRONTEND=noninteractive apt-get install -y -q mono-devel libmono-system-windows-forms4.0-cil xvfb xauth
fi
export MIDI_STUB_DIR=$(mktemp -d)
display=()
[ -n "${DISPLAY:-}" ] || display=(xvfb-run -a -s "-screen 0 1280x1024x24")
"${display[@]}" bash "$root/stubs/run.sh" dotnet test "$root/tests" --logger "console;verbosity=normal"
