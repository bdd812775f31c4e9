#!/usr/bin/env bash
# Starts ADUtil under Mono from the current directory (its Log.txt is written there), passing its
# arguments through (none for the form, /help, /batch FILE). It starts the directory stand-in when
# it is not running, and without DISPLAY it runs on an Xvfb display, started when none is running.
set -e
here="$(cd "$(dirname "$0")" && pwd)"
bash "$here/../stubs/directory/start.sh"
if [ -z "${DISPLAY:-}" ]; then
  export DISPLAY=:99
  pgrep -f "Xvfb :99" > /dev/null || { Xvfb :99 -screen 0 1024x768x24 > /dev/null 2>&1 & sleep 1; }
fi
MONO_IOMAP=all exec mono "$here/src/bin/Debug/net48/ADUtil.exe" "$@"
