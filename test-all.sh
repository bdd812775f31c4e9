#!/usr/bin/env bash
# Builds all six parts and runs every test under Mono (the README's test command).
set -euo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all
# ADUtil's tests show its windows on an Xvfb display.
export DISPLAY=:98
Xvfb :98 -screen 0 1024x768x24 > /dev/null 2>&1 &
services=$!
# ADUtil's tests run against the directory stand-in, on a fresh data folder.
export DIRECTORY_DATA="$(mktemp -d)"
bash stubs/directory/start.sh
[ -f "$DIRECTORY_DATA/slapd.pid" ] && services="$services $(cat "$DIRECTORY_DATA/slapd.pid")"
trap 'kill $services 2> /dev/null' EXIT
dotnet build BackEnd.slnx
dotnet test BackEnd.slnx --no-build
