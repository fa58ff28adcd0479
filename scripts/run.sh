#!/usr/bin/env bash
# Builds one program and starts it under Mono on the current display (Xvfb where there is none).
# bash scripts/run.sh pelrorex [arguments]   or   bash scripts/run.sh brirovel [argument]
set -euo pipefail
source "$(dirname "$0")/setup.sh"
cd "$ROOT"
case "${1:-}" in
  pelrorex) project=001_PelroRex/src/PelroRex.vbproj exe=PelroRex.exe ;;
  brirovel) project=002_BriroVel/src/BriroVel.vbproj exe=BriroVel.exe ;;
  *) echo "usage: bash scripts/run.sh pelrorex|brirovel [arguments]" >&2; exit 2 ;;
esac
shift
dotnet build "$project"
exec mono "$(dirname "$project")/bin/Debug/net48/$exe" "$@"
