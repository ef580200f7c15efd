#!/usr/bin/env bash
# start.sh: builds Pet Monitor v2 and starts it under Mono, with the stand-in for the board
# (stubs/start-device.sh) on /dev/ttyACM0 as the Synergy port. Its arguments go to that script:
# --no-synergy serves the board without the Synergy name, so that its port is picked by hand.
# The stand-in stops when the last Pet Monitor window closes (Rescan and Update start it again).
set -eu
here=$(cd "$(dirname "$0")" && pwd)
dotnet build -nologo -v q "$here/src/PetMonitorv2.vbproj"
"$here/stubs/start-device.sh" --build-only
"$here/stubs/start-device.sh" "$@" &
device=$!
trap 'kill $device' EXIT
until [ -e /dev/ttyACM0 ] && { [ "${1:-}" = --no-synergy ] || [ -e /dev/serial/by-id/usb-Synergy_Pet_Monitor-if00 ]; }; do sleep 0.2; done
LD_PRELOAD=$here/stubs/bin/libptyioctl.so mono "$here/src/bin/Debug/net48/PetMonitorv2.exe"
while pgrep -f PetMonitorv2.exe >/dev/null; do sleep 1; done
