#!/usr/bin/env bash
# Builds LEDSign and the stand-ins in stubs/, starts the LED controller stand-in on a pty linked
# at the port given (default /dev/ttyACM0, so that COM番号 lists it; root may create it), runs
# LEDSign under Mono and stops the stand-in when the window closes.
set -e
cd "$(dirname "$0")"
port=${1:-/dev/ttyACM0}
gcc -shared -fPIC -o stubs/modemlines.so stubs/modemlines.c -ldl
dotnet build -v q src/LEDSign.vbproj
dotnet build -v q stubs/LEDController/LEDController.vbproj
if [ -L "$port" ]; then rm "$port"; fi
mono stubs/LEDController/bin/Debug/net48/LEDController.exe "$port" &
controller=$!
trap 'kill $controller; if [ -L "$port" ]; then rm "$port"; fi' EXIT
sleep 2
LD_PRELOAD=$PWD/stubs/modemlines.so mono src/bin/Debug/net48/LEDSign.exe
