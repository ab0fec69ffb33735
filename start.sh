#!/usr/bin/env bash
# Builds and starts the order server stand-in and Ordrevindue under Mono as a Danish user does.
# Without a DISPLAY it starts its own X desktop (Xvfb :99 with openbox and the trayer tray).
# The server listens on 127.0.0.1:$ORDER_SERVER_PORT with the login $ORDER_USERNAME/$ORDER_PASSWORD
# and the web menu in $ORDER_MENU_FILE;
# Diamond Basic's C: drive is $OLEDB_DRIVE, the spooler's printers are files in $WINSPOOL_DIR.
set -e
cd "$(dirname "$0")"
dotnet build Ordrevindue.slnx -v q -nologo
if [ -z "$DISPLAY" ]; then
  export DISPLAY=:99
  Xvfb :99 -screen 0 1024x768x24 > /dev/null 2>&1 &
  sleep 2
  openbox > /dev/null 2>&1 &
  trayer --edge bottom --align right --widthtype pixel --width 120 --heighttype pixel --height 24 > /dev/null 2>&1 &
  sleep 2
fi
port=${ORDER_SERVER_PORT:-18080}
mono stubs/OrderServer/bin/Debug/net48/OrderServer.exe $port "${ORDER_USERNAME:-pizza}" "${ORDER_PASSWORD:-hemmelig}" $ORDER_MENU_FILE &
trap "kill $!" EXIT
bin=$PWD/Ordrevindue/src/bin/Debug/net48
[ -d /dev/snd ] || export ALSA_CONFIG_PATH=$PWD/stubs/asound.conf
export FONTCONFIG_FILE=$PWD/stubs/fonts.conf
export LANG=da_DK.UTF-8 MONO_IOMAP=all LD_PRELOAD=$bin/libptymodem.so http_proxy=http://127.0.0.1:$port MONO_BROWSER_ENGINE=webkit
export OLEDB_DRIVE="${OLEDB_DRIVE:-$HOME/.ordrevindue/C}" WINSPOOL_DIR="${WINSPOOL_DIR:-$HOME/.ordrevindue/spool}"
mkdir -p "$OLEDB_DRIVE/Diamond/Basic" "$WINSPOOL_DIR"
mono $bin/Ordrevindue.exe
