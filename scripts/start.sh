#!/usr/bin/env bash
# Starts drabeZo as on the device: the build goes to "/Program Files/drabeZo", the stand-in ERP
# server listens on 127.0.0.1:1433 in the background (its catalogs in /var/tmp/drabezo-erp),
# a 240x320 display is opened (Xvfb, or Xephyr on DISPLAY), and mono runs drabeZo.exe there.
set -euo pipefail
cd "$(dirname "$0")/.."
scripts/install.sh
dotnet build src/drabeZo.vbproj -nologo -v q
dotnet build stubs/TdsServer/TdsServer.vbproj -nologo -v q
cp -r src/bin/Debug/net48/. "/Program Files/drabeZo/"
export MONO_IOMAP=all
if ! (exec 3<>/dev/tcp/127.0.0.1/1433) 2>/dev/null; then
    nohup mono stubs/TdsServer/bin/Debug/net48/TdsServer.exe >/tmp/drabezo-erp.log 2>&1 &
fi
# The screens lay themselves out for the device's 240x320 screen: the program gets a display that
# size, its own Xvfb when DISPLAY is unset, else an Xephyr window on the user's display.
display=99
while [ -e "/tmp/.X$display-lock" ]; do display=$((display + 1)); done
if [ -z "${DISPLAY:-}" ]; then
    Xvfb ":$display" -screen 0 240x320x24 >/dev/null 2>&1 &
else
    Xephyr ":$display" -screen 240x320x24 -title drabeZo >/dev/null 2>&1 &
fi
export DISPLAY=":$display"
for _ in $(seq 50); do [ -e "/tmp/.X11-unix/X$display" ] && break; sleep 0.1; done
cd "/Program Files/drabeZo"
exec mono drabeZo.exe
