#!/bin/sh
# Starts the program on one end of a pty pair (socat) with the RBT-2300 stand-in (stubs/) on the
# other, playing the track file given (default: the stand-in's example track). Run it under an X
# display, e.g.: xvfb-run -a ./start.sh   Build first (see README).
# The first start writes pref.txt beside the exe: dumps to ./dumps, port /tmp/rbt2300/ttyRBT.
set -e
cd "$(dirname "$0")"
exe=src/bin/Debug/net48
stub=stubs/RBT2300Stub/bin/Debug/net48
track=$(readlink -f "${1:-stubs/RBT2300Stub/exemple.trk}")
[ -f stubs/modemlines.so ] || gcc -shared -fPIC -o stubs/modemlines.so stubs/modemlines.c -ldl
mkdir -p /tmp/rbt2300 dumps
rm -f /tmp/rbt2300/ttyRBT /tmp/rbt2300/logger
socat pty,rawer,link=/tmp/rbt2300/ttyRBT pty,rawer,link=/tmp/rbt2300/logger &
pids=$!
trap 'kill $pids 2>/dev/null' EXIT
while [ ! -e /tmp/rbt2300/logger ]; do sleep 0.1; done
mono $stub/RBT2300Stub.exe /tmp/rbt2300/logger "$track" &
pids="$pids $!"
[ -f $exe/pref.txt ] || printf '%s\n%s\n' "$PWD/dumps" "/tmp/rbt2300/ttyRBT OZI X24" > $exe/pref.txt
LD_PRELOAD=$PWD/stubs/modemlines.so MONO_IOMAP=all mono $exe/RBT2300PC.exe
