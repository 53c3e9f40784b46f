#!/usr/bin/env bash
# Builds and runs the program with its stand-ins (see README.md).
#   bash run.sh test             build, then run all tests
#   bash run.sh start            build, then start Form2
set -euo pipefail
cd "$(dirname "$0")"
export LANG=de_DE.UTF-8 DOTNET_CLI_UI_LANGUAGE=en DOTNET_NOLOGO=1 MONO_IOMAP=all

dotnet build BelleTro.sln -v q -nologo

case "${1:-}" in
  test)
    xvfb-run -a dotnet test BelleTro.sln --no-build ;;
  start)
    cd 001_BelleTro/src/bin/Debug/net48
    if [ -n "${DISPLAY:-}" ]; then mono BelleTroCDBib.exe
    else xvfb-run -a -s "-screen 0 1024x768x24" mono BelleTroCDBib.exe; fi ;;
  *)
    echo "usage: bash run.sh test|start" >&2; exit 2 ;;
esac
