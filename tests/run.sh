#!/usr/bin/env bash
# The test command: installs what a fresh machine lacks (Mono with WinForms, Xvfb), starts Xvfb
# when there is no display, and runs the tests on the MIDI device stand-in (stubs/run.sh).
set -euo pipefail
root=$(cd "$(dirname "$0")/.." && pwd)
if ! command -v mono >/dev/null || ! command -v Xvfb >/dev/null || [ ! -e /usr/lib/mono/4.5/System.Windows.Forms.dll ]; then
    apt-get update -q
    DEBIAN_FRONTEND=noninteractive apt-get install -y -q mono-devel libmono-system-windows-forms4.0-cil xvfb
fi
if [ -z "${DISPLAY:-}" ]; then
    Xvfb :97 -screen 0 1280x1024x24 >/dev/null 2>&1 &
    trap 'kill $!' EXIT
    export DISPLAY=:97
fi
export MIDI_STUB_DIR=$(mktemp -d)
bash "$root/stubs/run.sh" dotnet test "$root/tests" --logger "console;verbosity=normal"
