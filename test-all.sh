#!/usr/bin/env bash
# Builds all six parts, starts what the tests run against, and runs every test under Mono (the
# README's test command).
set -euo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all
dotnet build BackEnd.slnx
# ADUtil's tests show its windows on an Xvfb display.
export DISPLAY=:98
Xvfb :98 -screen 0 1024x768x24 > /dev/null 2>&1 &
services=$!
trap 'kill $services 2> /dev/null' EXIT
# ADUtil's tests run against the directory stand-in, on a fresh data folder.
export DIRECTORY_DATA="$(mktemp -d)"
bash stubs/directory/start.sh
[ -f "$DIRECTORY_DATA/slapd.pid" ] && services="$services $(cat "$DIRECTORY_DATA/slapd.pid")"
# The NotificationServices tests call the web application stand-in on the port their App.config names.
dotnet stubs/NotificationWeb/bin/Debug/net10.0/NotificationWeb.dll --Port=8090 > /dev/null &
services="$services $!"
for i in $(seq 100); do (echo > /dev/tcp/127.0.0.1/8090) 2> /dev/null && break; sleep 0.2; done
dotnet test BackEnd.slnx --no-build
