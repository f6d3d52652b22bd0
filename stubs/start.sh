#!/usr/bin/env bash
# Starts the radio's stand-in (stubs/Radio) on /dev/ttyUSB0 with the memory image named as the
# argument (all 255 when the file is missing, saved after each write), then the program with the
# modem-line library (stubs/modemlines.c) preloaded. In the program: Port, /dev/ttyUSB0, OK.
set -eu
image=$(realpath "${1:?usage: bash stubs/start.sh IMAGE}")
cd "$(dirname "$0")/.."
gcc -shared -fPIC -o stubs/modemlines.so stubs/modemlines.c -ldl
dotnet build stubs/Radio -v q -nologo
dotnet build src -v q -nologo
rm -f /dev/ttyUSB0
socat pty,raw,echo=0,link=/dev/ttyUSB0 EXEC:"mono $PWD/stubs/Radio/bin/Debug/net48/Radio.exe $image" &
trap 'kill $!' EXIT
while [ ! -e /dev/ttyUSB0 ]; do sleep 0.1; done
LD_PRELOAD=$PWD/stubs/modemlines.so mono src/bin/Debug/net48/Analog1.exe
