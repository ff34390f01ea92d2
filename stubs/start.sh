#!/bin/sh
# Starts the program talking to the stand-in device (stubs/Device) instead of a flow meter.
# It builds the program, the stand-in and the modem-line preload library (ptyline.c), makes a
# pseudo-terminal line with socat (the program's end is listed as PORT, /dev/ttyUSB9 unless set),
# starts the stand-in on the other end with the reply table given (stubs/replies.txt unless
# given), and starts the program, under Xvfb when there is no display.
# Usage: stubs/start.sh [TABLE]
set -e
here=$(cd "$(dirname "$0")" && pwd)
root=$(dirname "$here")
table=$(realpath "${1:-$here/replies.txt}")
port=${PORT:-/dev/ttyUSB9}
mkdir -p "$here/bin"
dotnet build "$root/src/CommunicationUtility.vbproj" -nologo -v q
dotnet build "$here/Device/Device.vbproj" -nologo -v q
cc -shared -fPIC -O2 -o "$here/bin/ptyline.so" "$here/ptyline.c" -ldl

rm -f "$port" "$here/bin/device-end"
socat "pty,link=$port,raw,echo=0" "pty,link=$here/bin/device-end,raw,echo=0" &
line=$!
while [ ! -e "$port" ] || [ ! -e "$here/bin/device-end" ]; do sleep 0.1; done
mono "$here/Device/bin/Debug/net48/Device.exe" "$here/bin/device-end" "$table" &
device=$!
trap 'kill $device $line 2>/dev/null' EXIT INT TERM

app="$root/src/bin/Debug/net48/CommunicationUtility.exe"
if [ -n "$DISPLAY" ]; then
    LD_PRELOAD="$here/bin/ptyline.so" mono "$app"
else
    LD_PRELOAD="$here/bin/ptyline.so" xvfb-run -a -s "-screen 0 1024x768x24" mono "$app"
fi
