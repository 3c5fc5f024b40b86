#!/usr/bin/env bash
# Installs what drabeZo's build, tests and start need on a bare Debian machine (the .NET SDK is
# the machine's own), and makes the device's folder: the code spells it both
# "\Program Files\drabeZo" and "\program files\drabezo", so the second is a link to the first.
set -euo pipefail
sudo=$([ "$(id -u)" = 0 ] || echo sudo)
packages="mono-complete xvfb xserver-xephyr xauth libgdiplus sqlite3 gcc fonts-wqy-microhei"
if ! dpkg -s $packages >/dev/null 2>&1; then
    $sudo apt-get update
    DEBIAN_FRONTEND=noninteractive $sudo apt-get install -y $packages
fi
$sudo mkdir -p "/Program Files/drabeZo" "/program files"
[ -e "/program files/drabezo" ] || $sudo ln -s "/Program Files/drabeZo" "/program files/drabezo"
