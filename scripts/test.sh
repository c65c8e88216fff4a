#!/usr/bin/env bash
# Builds, starts the whole stack on a fresh data folder, runs the tests and stops what it started.
set -euo pipefail
cd "$(dirname "$0")/.."
export DATA_DIR=$(mktemp -d)
trap 'bash scripts/stop.sh; rm -rf "$DATA_DIR"' EXIT
bash scripts/start.sh
dotnet test tests/EasyPOS.Tests.vbproj -nologo
