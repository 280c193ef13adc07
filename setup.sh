#!/usr/bin/env bash
# Installs what the parts need (Debian packages, NuGet restore) and builds every part.
set -eu
cd "$(dirname "$0")"
pkgs="mono-complete mono-fastcgi-server4 nginx xvfb xauth socat wsjtx curl gcc imagemagick libsqlite3-0"
missing=$(for p in $pkgs; do dpkg -s "$p" >/dev/null 2>&1 || echo "$p"; done)
if [ -n "$missing" ]; then
  apt-get update -qq
  DEBIAN_FRONTEND=noninteractive apt-get install -y -qq $missing >/dev/null
fi
export DOTNET_CLI_TELEMETRY_OPTOUT=1 DOTNET_NOLOGO=1
for p in PROJECTS; do
  dotnet build "$p" -nologo -v q
done
