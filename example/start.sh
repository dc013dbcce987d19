#!/usr/bin/env bash
# Prepares PostgreSQL, builds the example and starts it (under a virtual display without DISPLAY).
set -euo pipefail
cd "$(dirname "$0")/.."
bash .ci/postgres.sh
dotnet build example/Example.vbproj -v q -nologo
export MONO_IOMAP=all
if [ -n "${DISPLAY:-}" ]; then mono example/bin/Debug/net48/Example.exe; else xvfb-run -a mono example/bin/Debug/net48/Example.exe; fi
