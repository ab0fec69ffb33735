#!/usr/bin/env bash
# Builds all parts and runs every test under Mono as a Danish user, with a fresh home folder (the
# settings and the registry live there). Needs an X display with a window manager and a tray.
# libptymodem.so lets Mono open a pty as a serial port (stubs/ptymodem); the tests start the order
# server stand-in on port 18080 as the program's proxy, and the browser engine stand-in serves WebBrowser.
set -e
cd "$(dirname "$0")"
dotnet build Ordrevindue.slnx
runner=$(ls ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe)
tests=Ordrevindue/Tests/bin/Debug/net48
[ -d /dev/snd ] || export ALSA_CONFIG_PATH=$PWD/stubs/asound.conf
export FONTCONFIG_FILE=$PWD/stubs/fonts.conf
HOME=$(mktemp -d) LD_PRELOAD=$PWD/$tests/libptymodem.so LANG=da_DK.UTF-8 MONO_IOMAP=all \
  http_proxy=http://127.0.0.1:18080 MONO_BROWSER_ENGINE=webkit timeout 1200 mono "$runner" $tests/Ordrevindue.Tests.dll -noappdomain -parallel none
