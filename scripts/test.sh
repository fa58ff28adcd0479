#!/usr/bin/env bash
# Installs what is missing, starts Xvfb and MariaDB, builds everything and runs all tests.
set -euo pipefail
source "$(dirname "$0")/setup.sh"
cd "$ROOT"
dotnet build PelroRex.sln
timeout 30m dotnet test tests/Tests.vbproj --no-build
