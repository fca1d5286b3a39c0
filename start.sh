#!/usr/bin/env bash
# Builds the site (unless NO_BUILD is set), creates the database on first start, and serves src/ on 127.0.0.1:$PORT (default 8080)
# through mono-fastcgi-server4 behind nginx; ROOT may name a copy of src/ to serve. "./start.sh stop" stops that port.
set -e
cd "$(dirname "$0")"
PORT=${PORT:-8080}
ROOT=${ROOT:-$PWD/src}
RUN=/tmp/reportshow-$PORT
export MONO_IOMAP=all
if [ -f "$RUN/nginx.pid" ]; then kill "$(cat "$RUN/nginx.pid")" 2>/dev/null || true; fi
if [ -f "$RUN/fastcgi.pid" ]; then kill "$(cat "$RUN/fastcgi.pid")" 2>/dev/null || true; fi
rm -rf "$RUN"
[ "${1:-}" = stop ] && exit 0
[ -n "${NO_BUILD:-}" ] || dotnet build src/ReportShow.vbproj -nologo -v q
[ -f "$ROOT/App_Data/TheReporter.sdf" ] || sqlite3 "$ROOT/App_Data/TheReporter.sdf" < src/App_Data/TheReporter.sql
mkdir -p "$RUN"
sed -e "s#@PORT@#$PORT#g" -e "s#@ROOT@#$ROOT#g" -e "s#@RUN@#$RUN#g" host/nginx.conf > "$RUN/nginx.conf"
nohup fastcgi-mono-server4 /applications=/:"$ROOT" /socket=unix:"$RUN/fastcgi.sock" > "$RUN/fastcgi.log" 2>&1 &
echo $! > "$RUN/fastcgi.pid"
nginx -c "$RUN/nginx.conf"
for i in $(seq 1 60); do [ -S "$RUN/fastcgi.sock" ] && break; sleep 0.5; done
chmod 777 "$RUN/fastcgi.sock" 2>/dev/null || true
echo "TheReporter: http://127.0.0.1:$PORT/Default.aspx"
