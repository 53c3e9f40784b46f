#!/usr/bin/env bash
# Builds and runs the program with its stand-ins (see README.md).
#   bash run.sh test                    build, start the stand-ins, run all tests, stop them
#   bash run.sh start                   build, start the stand-ins and Form2
#   bash run.sh example METHOD [ARGS]   build, start the stand-ins and call clsCDBib like its caller
set -euo pipefail
cd "$(dirname "$0")"
top=$PWD
export LANG=de_DE.UTF-8 DOTNET_CLI_UI_LANGUAGE=en DOTNET_NOLOGO=1 MONO_IOMAP=all
# Windows authentication goes through GSSAPI (gss-ntlmssp) with the stand-in user of this file.
export NTLM_USER_FILE=$top/stubs/sqlserver/ntlm_users

dotnet build BelleTro.sln -v q -nologo
# The CD library stand-in goes beside every build of the library that imports it.
gcc -shared -fPIC -O2 -o stubs/vlbapi/libvlbapi.so stubs/vlbapi/vlbapi.c
for dir in $(dirname $(find . -path '*/bin/*' -name BelleTro.dll)); do cp stubs/vlbapi/libvlbapi.so "$dir/"; done

pids=()
trap 'kill "${pids[@]}" 2>/dev/null || true' EXIT
# $1: the SQL Server stand-in's data folder
start_stubs() {
  dotnet stubs/sqlserver/bin/Debug/net10.0/SqlServerStub.dll "$1" BelleTro/src/Schema stubs/sqlserver &
  pids+=($!)
  dotnet stubs/knv/bin/Debug/net10.0/KnvStub.dll 8089 "$1" &
  pids+=($!)
  for port in 1433 8089; do
    for _ in $(seq 50); do (exec 3<>/dev/tcp/127.0.0.1/$port) 2>/dev/null && break; sleep 0.2; done
    (exec 3<>/dev/tcp/127.0.0.1/$port) 2>/dev/null || { echo "a stand-in did not start" >&2; exit 1; }
  done
}
# Only the program's own process reaches the web service, through the stand-in as its proxy.
web() { http_proxy=http://127.0.0.1:8089 "$@"; }
# Windows on the display, or under Xvfb when there is none.
gui() { if [ -n "${DISPLAY:-}" ]; then "$@"; else xvfb-run -a -s "-screen 0 1024x768x24" "$@"; fi; }

case "${1:-}" in
  test)
    data=$(mktemp -d)
    start_stubs "$data"
    web xvfb-run -a dotnet test BelleTro.sln --no-build -m:1
    rm -rf "$data" ;;
  start)
    start_stubs "$top/data"
    web gui mono BelleTroCDBib/src/bin/Debug/net48/BelleTroCDBib.exe ;;
  example)
    shift
    start_stubs "$top/data"
    web gui mono BelleTroCDBib/example/bin/Debug/net48/Aufrufer.exe "$@" ;;
  *)
    echo "usage: bash run.sh test|start|example METHOD [ARGS]" >&2; exit 2 ;;
esac
