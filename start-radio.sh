#!/usr/bin/env bash
# Starts the radio program (src/wsprlinux) under Mono in the working folder run/radio (with wav/),
# on $DISPLAY, or on a virtual display (xvfb-run) when DISPLAY is unset.
# --board (first argument): with the DDS board stand-in on a pty, see below.
# SPOT_SITE: base address of the spot database site (setting SpotSite in wsprlinux.exe.config).
set -eu
cd "$(dirname "$0")"
ROOT=$PWD
RUN=$ROOT/run/radio
flock /tmp/lock-radio dotnet build src/wsprlinux/wsprlinux.csproj -nologo -v q >/dev/null
mkdir -p "$RUN/wav" "$RUN/app"
cp -r src/wsprlinux/bin/Debug/net48/. "$RUN/app/"
# Receive chain stand-ins (stubs/): k9an-wsprd and fft in the working folder, arecord on PATH, and
# the spot database site on 127.0.0.1:${SPOT_PORT:-8073} unless SPOT_SITE names another site.
for p in arecord fft spotsite; do flock /tmp/lock-radio dotnet build stubs/$p/$p.csproj -nologo -v q >/dev/null; done
ln -sf "$ROOT/stubs/k9an-wsprd/k9an-wsprd" "$ROOT/stubs/fft/fft" "$RUN/"
export PATH="$ROOT/stubs/arecord:$PATH"
if [ -z "${SPOT_SITE:-}" ]; then
  SPOT_SITE=http://127.0.0.1:${SPOT_PORT:-8073}
  mono stubs/spotsite/bin/Debug/net48/spotsite.exe "${SPOT_PORT:-8073}" stubs/spotsite/spots.txt "$RUN/spotsite.txt" >"$RUN/spotsite.log" 2>&1 &
  (site=$!; while kill -0 $$ 2>/dev/null; do sleep 2; done; kill $site) &
  for i in $(seq 50); do curl -s -o /dev/null "$SPOT_SITE/olddb" && break; sleep 0.2; done
fi
if [ -n "${SPOT_SITE:-}" ]; then
  sed -i "s|<value>http[^<]*</value>|<value>$SPOT_SITE</value>|" "$RUN/app/wsprlinux.exe.config"
fi
if [ "${1:-}" = "--board" ]; then
  # DDS board stand-in behind a socat pty linked as $BOARD_TTY (log run/radio/ddsboard.log); the
  # shim lets Mono open a pty. socat ends when this script's process (the program) ends.
  shift
  gcc -shared -fPIC -o "$RUN/ptyshim.so" stubs/ddsboard/ptyshim.c -ldl
  mcs -out:"$RUN/ddsboard.exe" stubs/ddsboard/ddsboard.cs >/dev/null
  socat PTY,link="${BOARD_TTY:-/dev/ttyUSB0}",raw,echo=0 EXEC:"mono $RUN/ddsboard.exe" 2>>"$RUN/ddsboard.log" &
  (spid=$!; while kill -0 $$ 2>/dev/null; do sleep 2; done; kill $spid) &
  export LD_PRELOAD=$RUN/ptyshim.so
fi
cd "$RUN"
export MONO_IOMAP=all
if [ -z "${DISPLAY:-}" ]; then
  exec xvfb-run -a -s "-screen 0 1280x800x24" mono "$RUN/app/wsprlinux.exe" "$@"
fi
exec mono "$RUN/app/wsprlinux.exe" "$@"
