#!/usr/bin/env bash
# Starts the focuser device stand-in on the COM port in src/EltaFen.ini, lays the settings file down
# where the driver looks for it, and runs the example client on this terminal; the device stops with
# the client. The device's temperature in degrees C, or N/A, is the first argument (21.5 without one).
set -e
cd "$(dirname "$0")"
run=example/bin/Debug/net48
folder='C:\program files\common files\ascom\focuser\'
cp src/EltaFen.ini "$run/${folder}EltaFen.ini"
ln -sf "${folder}EltaFen.ini" "$run/${folder}eltafen.ini"
mono stubs/Device/bin/Debug/net48/FocuserDevice.exe "$(tr -d '[:space:]' < src/EltaFen.ini)" "${1:-21.5}" &
trap "kill $!" EXIT
sleep 1
cd "$run"
mono Client.exe
