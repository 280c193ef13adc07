#!/bin/bash
# Starts the issue-tracking site on 127.0.0.1 and returns: builds it, makes a fresh database from
# src/test1/App_Data/schema.sql, runs the SQL Server stand-in, fastcgi-mono-server4 and nginx,
# waits until the site answers and prints its URL. `./start-site.sh stop` stops them.
# Runtime files (database, logs, pids) go to run/.
set -e
cd "$(dirname "$0")"
ROOT=$PWD
NGINX=(nginx -p "$ROOT/" -c "$ROOT/src/nginx-site.conf" -e run/nginx-error.log)

stop() {
    for p in tds fastcgi; do
        if [ -f run/$p.pid ]; then kill "$(cat run/$p.pid)" 2>/dev/null || true; rm -f run/$p.pid; fi
    done
    if [ -f run/nginx.pid ]; then "${NGINX[@]}" -s stop 2>/dev/null || true; fi
}
stop
[ "$1" = stop ] && exit 0

mkdir -p run/nginx-tmp run/aspnet-temp
flock /tmp/lock-site dotnet build --disable-build-servers -v q -nologo src/App.vbproj
flock /tmp/lock-site dotnet build --disable-build-servers -v q -nologo stubs/sqlserver/SqlServerStandIn.vbproj

# Fresh database and users file (the membership stand-in seeds the admin and technician accounts).
rm -f run/site.db src/test1/App_Data/users.txt
nohup dotnet stubs/sqlserver/bin/Debug/net10.0/SqlServerStandIn.dll 14330 run/site.db src/test1/App_Data/schema.sql \
    > run/tds.log 2>&1 < /dev/null &
echo $! > run/tds.pid
# Run from the web root: Web.config's compilation tempDirectory (../../run/aspnet-temp) is relative.
(cd src/test1 && MONO_IOMAP=all exec nohup fastcgi-mono-server4 --applications=/:"$ROOT/src/test1" \
    --socket=tcp:127.0.0.1:9090 > "$ROOT/run/fastcgi.log" 2>&1 < /dev/null) &
echo $! > run/fastcgi.pid
"${NGINX[@]}"

for i in $(seq 120); do
    code=$(curl -s -o /dev/null -w '%{http_code}' http://127.0.0.1:8090/Login.aspx || true)
    if [ "$code" != 000 ] && [ "$code" != 502 ]; then
        echo "Site: http://127.0.0.1:8090/ (Login.aspx answered $code)"
        exit 0
    fi
    sleep 1
done
echo "The site did not answer; see run/*.log" >&2
exit 1
