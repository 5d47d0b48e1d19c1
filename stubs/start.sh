#!/usr/bin/env bash
# Start script for the collector stand-in (stubs/Kolektor) on a serial port made of a
# pseudo-terminal pair.
#   stubs/start.sh PORT [PROGRAM.exe [ARGUMENTS...]]
# For PORT (COM1, COM3, COM5, COM7, ...) it starts socat and the stand-in unless they already run,
# then runs PROGRAM under Mono in the folder that holds the PORT link, with the modem signal
# stand-in (stubs/modem.c) preloaded, passing on its ARGUMENTS.
#   KOLEKTOR         folder of the port links and of the stand-in's memory (default: stubs/run);
#                    the stand-in keeps its memory in $KOLEKTOR/kolektor-PORT
#   KOLEKTOR_OPCJE   the stand-in's settings, e.g. "sn=123 program='EtDruk ver.3 PJ' zegar=10"
set -e
stubs=$(cd "$(dirname "$0")" && pwd)
port=$1
[ -n "$port" ] || { echo "usage: $0 PORT [PROGRAM.exe [ARGUMENTS...]]" >&2; exit 2; }
shift
katalog=${KOLEKTOR:-$stubs/run}
mkdir -p "$katalog"
katalog=$(cd "$katalog" && pwd)
mkdir -p "$stubs/bin"
[ -f "$stubs/bin/modem.so" ] || cc -shared -fPIC -O2 -o "$stubs/bin/modem.so" "$stubs/modem.c" -ldl

if ! { [ -f "$katalog/$port.pid" ] && kill -0 $(cat "$katalog/$port.pid") 2>/dev/null; }; then
  rm -f "$katalog/$port" "$katalog/$port.kolektor"
  socat pty,raw,echo=0,link="$katalog/$port" pty,raw,echo=0,link="$katalog/$port.kolektor" &
  socat_pid=$!
  for _ in $(seq 50); do [ -e "$katalog/$port.kolektor" ] && break; sleep 0.1; done
  eval "opcje=($KOLEKTOR_OPCJE)"
  mono "$stubs/bin/Kolektor.exe" "$katalog/$port.kolektor" "$katalog/kolektor-$port" "${opcje[@]}" &
  echo "$socat_pid $!" > "$katalog/$port.pid"
  sleep 1
fi

[ $# -gt 0 ] || exit 0
program=$(realpath "$1")
shift
cd "$katalog"
LD_PRELOAD="$stubs/bin/modem.so" MONO_IOMAP=all exec mono "$program" "$@"
