#!/usr/bin/env bash
# Installs what the parts need (Debian packages, NuGet restore) and builds every part.
set -eu
cd "$(dirname "$0")"
pkgs="mono-complete mono-fastcgi-server4 nginx xvfb xauth socat wsjtx curl gcc libc6-dev libsqlite3-0"
missing=$(for p in $pkgs; do dpkg -s "$p" >/dev/null 2>&1 || echo "$p"; done)
if [ -n "$missing" ]; then
  apt-get update -qq
  DEBIAN_FRONTEND=noninteractive apt-get install -y -qq $missing >/dev/null
fi
export DOTNET_CLI_TELEMETRY_OPTOUT=1 DOTNET_NOLOGO=1
for p in src/App.vbproj stubs/sqlserver/SqlServerStandIn.vbproj src/personalplanner/example/Example.csproj \
         src/wsprlinux/wsprlinux.csproj stubs/arecord/arecord.csproj stubs/fft/fft.csproj stubs/spotsite/spotsite.csproj \
         src/shortcut/ShortcutTool.csproj; do
  dotnet build "$p" -nologo -v q
done
