#!/usr/bin/env bash
# Starts drabeZo as on the device: the build goes to "/Program Files/drabeZo", the stand-in ERP
# server listens on 127.0.0.1:1433 in the background (its catalogs in /var/tmp/drabezo-erp),
# Xvfb stands in for a display when DISPLAY is unset, and mono runs drabeZo.exe there.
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
if [ -z "${DISPLAY:-}" ]; then
    Xvfb :99 -screen 0 800x600x24 >/dev/null 2>&1 &
    export DISPLAY=:99
    sleep 1
fi
cd "/Program Files/drabeZo"
exec mono drabeZo.exe
