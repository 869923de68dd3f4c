#!/usr/bin/env bash
# Starts SK5004 as a user does: installs and builds what is missing, starts the database and the
# printer stand-ins, and opens the program on $DISPLAY (an Xvfb display :99 when none is set).
# Arguments go to the program (e.g. ./start.sh 3).
set -e
cd "$(dirname "$0")"
./install.sh
stubs/db/setup.sh
stubs/printer.sh
if [ -z "$DISPLAY" ]; then
  export DISPLAY=:99
  pgrep -f "Xvfb :99" >/dev/null || { Xvfb :99 -screen 0 1280x1024x24 >/dev/null 2>&1 & sleep 1; }
fi
cd src/bin/Debug/net48
LANG=ja_JP.UTF-8 MONO_IOMAP=all exec mono SK5004.exe "$@"
