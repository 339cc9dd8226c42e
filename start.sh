#!/bin/bash
# Starts the page: builds if needed, creates the database from src/App_Data/schema.sql when it is missing, starts
# mono-fastcgi-server4 behind nginx on 127.0.0.1 and prints the sign-in address. `./start.sh stop` stops it.
# Settings: PORT (8080), FCGI_PORT (PORT + 1), ROOT (the web root, src), RUN (pid and log files, run/).
set -e
repo=$(cd "$(dirname "$0")" && pwd)
PORT=${PORT:-8080}
FCGI_PORT=${FCGI_PORT:-$((PORT + 1))}
ROOT=$(cd "${ROOT:-$repo/src}" && pwd)
RUN=${RUN:-$repo/run}
mkdir -p "$RUN/tmp"
RUN=$(cd "$RUN" && pwd)

for pidfile in "$RUN/nginx.pid" "$RUN/fastcgi.pid"; do
    if [ -f "$pidfile" ]; then kill "$(cat "$pidfile")" 2>/dev/null || true; rm -f "$pidfile"; fi
done
[ "$1" = stop ] && exit 0

[ -f "$repo/src/bin/App.dll" ] && [ -d "$repo/src/node_modules" ] || "$repo/build.sh"
mkdir -p "$ROOT/App_Data"
[ -f "$ROOT/App_Data/hospital.db" ] || sqlite3 "$ROOT/App_Data/hospital.db" < "$repo/src/App_Data/schema.sql"
ln -sf "$repo/stubs/Login.aspx" "$ROOT/Login.aspx"

PATH="$repo/stubs:$PATH" nohup fastcgi-mono-server4 /applications=/:"$ROOT" /socket=tcp:127.0.0.1:"$FCGI_PORT" \
    > "$RUN/fastcgi.log" 2>&1 &
echo $! > "$RUN/fastcgi.pid"
sed -e "s#@PORT@#$PORT#g; s#@FCGI_PORT@#$FCGI_PORT#g; s#@ROOT@#$ROOT#g; s#@RUN@#$RUN#g" "$repo/deploy/nginx.conf" > "$RUN/nginx.conf"
nginx -e "$RUN/nginx-error.log" -c "$RUN/nginx.conf"

url="http://127.0.0.1:$PORT/Login.aspx"
for _ in $(seq 120); do
    curl -sf -o /dev/null "$url" && { echo "Sign in at $url"; exit 0; }
    sleep 1
done
echo "The page did not answer at $url: see $RUN/fastcgi.log" >&2
exit 1
