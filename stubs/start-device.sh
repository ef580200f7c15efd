#!/usr/bin/env bash
# start-device.sh: starts the stand-in for the Synergy pet monitor board (Device/Board.vb, not the
# real device) behind a pseudo-terminal at /dev/ttyACM0, and links that port as a USB board is
# linked, /dev/serial/by-id/usb-Synergy_Pet_Monitor-if00, so that the WMI stand-in names it Synergy.
# It first builds what is needed under Mono: the board program and bin/libptyioctl.so, the
# LD_PRELOAD library that lets SerialPort.Open work on the pty. It runs until SIGTERM or SIGINT.
# usage: start-device.sh [--no-synergy] [--build-only] [STATE_FILE]  (default: Device/sample-state.txt)
set -eu
here=$(cd "$(dirname "$0")" && pwd)
port=/dev/ttyACM0
link=/dev/serial/by-id/usb-Synergy_Pet_Monitor-if00
synergy=yes build_only=no state=$here/Device/sample-state.txt
for arg; do
  case $arg in
    --no-synergy) synergy=no ;;
    --build-only) build_only=yes ;;
    *) state=$(realpath "$arg") ;;
  esac
done

mkdir -p "$here/bin"
[ "$here/bin/libptyioctl.so" -nt "$here/ptyioctl.c" ] ||
  gcc -shared -fPIC -O2 -o "$here/bin/libptyioctl.so" "$here/ptyioctl.c" -ldl
board=$here/Device/bin/Debug/net48/PetMonitorDevice.exe
[ "$board" -nt "$here/Device/Board.vb" ] || dotnet build -nologo -v q "$here/Device/PetMonitorDevice.vbproj" >&2
[ $build_only = no ] || exit 0

trap 'kill $socat 2>/dev/null; [ $synergy = no ] || rm -f "$link"' EXIT
trap 'exit 0' TERM INT
socat pty,link=$port,raw,echo=0,ignoreeof "EXEC:mono $board $state" &
socat=$!
if [ $synergy = yes ]; then
  while [ ! -e $port ]; do sleep 0.1; done
  mkdir -p "$(dirname $link)"
  ln -sfn ../../ttyACM0 "$link"
fi
wait $socat
