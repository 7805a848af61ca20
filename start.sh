#!/usr/bin/env bash
# Starts the program with what it needs from stubs/: the stand-in settings (when the program has
# none yet) and the stand-in GARVIDEX device, under Xvfb when there is no display.
set -euo pipefail
cd "$(dirname "$0")"
dotnet build SoldaBex.slnx -nologo -v q
cp -n stubs/GARVIDEXConfiguration.ini src/bin/Debug/ || true
mono stubs/Device/bin/Debug/GARVIDEXDevice.exe 10001 GARVIDEX423 &
device=$!
trap 'kill $device 2>/dev/null' EXIT
cd src/bin/Debug
if [ -n "${DISPLAY:-}" ]; then run=(); else run=(xvfb-run -a -s "-screen 0 1600x1200x24"); fi
MONO_IOMAP=all LANG=C "${run[@]}" mono SoldaBex.exe
