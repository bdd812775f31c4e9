#!/usr/bin/env bash
# Builds all six parts and runs every test under Mono (the README's test command).
set -euo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all
dotnet build BackEnd.slnx
dotnet test BackEnd.slnx --no-build
