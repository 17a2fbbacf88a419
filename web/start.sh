#!/usr/bin/env bash
# Starts the web application in the foreground: Debian's fastcgi-mono-server4 serves src/ behind
# nginx on 127.0.0.1:$PORT (8080 when unset); fastcgi-mono-server4 listens on 127.0.0.1:$PORT+1.
# Ctrl-C (or SIGTERM) stops it and ends the two processes it started.
set -euo pipefail
root=$(cd "$(dirname "$0")/.." && pwd)
port=${PORT:-8080}
fastcgi_port=$((port + 1))

dotnet build "$root/src/GARROLIXDirectory.vbproj"
if [ ! -f "$root/src/App_Data/directory.db" ]; then
    sqlite3 "$root/src/App_Data/directory.db" < "$root/src/App_Data/directory.sql"
fi

run=$(mktemp -d)
chmod 755 "$run"
sed -e "s#@ROOT@#$root/src#g" -e "s#@RUN@#$run#g" -e "s#@PORT@#$port#g" -e "s#@FASTCGI_PORT@#$fastcgi_port#g" \
    "$root/web/nginx.conf" > "$run/nginx.conf"

fastcgi-mono-server4 /applications=/:"$root/src" /socket=tcp:127.0.0.1:$fastcgi_port &
fastcgi_pid=$!
nginx -p "$run" -e "$run/error.log" -c "$run/nginx.conf" -g 'daemon off;' &
nginx_pid=$!
trap 'kill $nginx_pid $fastcgi_pid 2>/dev/null || true; wait $nginx_pid $fastcgi_pid 2>/dev/null || true; rm -rf "$run"' EXIT
trap 'exit 0' INT TERM
echo "Serving src/ on http://127.0.0.1:$port/"
wait -n $nginx_pid $fastcgi_pid
