#!/usr/bin/env bash
# Installs what is missing, starts what the tests need, builds everything and runs every test.
set -euo pipefail
cd "$(dirname "$0")"
sudo=$([ "$(id -u)" = 0 ] || echo sudo)
missing=""
for package in mono-complete xvfb socat gcc; do
  dpkg -s "$package" >/dev/null 2>&1 || missing="$missing $package"
done
if [ -n "$missing" ]; then
  $sudo apt-get update -q
  DEBIAN_FRONTEND=noninteractive $sudo apt-get install -y -q $missing
fi
gcc -shared -fPIC -O2 -o stubs/ptyioctl.so stubs/ptyioctl.c -ldl
dotnet build Tozin.slnx
xvfb-run -a dotnet test Tozin.slnx --no-build -e LD_PRELOAD="$PWD/stubs/ptyioctl.so"
