#!/usr/bin/env bash
# Serves src/ at http://127.0.0.1:$PORT/ (8080 unless set): Mono's ASP.NET FastCGI server (on
# 127.0.0.1:$FASTCGI_PORT, 9000 unless set) behind nginx. Stays in the foreground; stopping it ends both.
set -eu
here=$(cd "$(dirname "$0")" && pwd)
run=$(mktemp -d)
trap 'exit 143' INT TERM
trap 'kill $(jobs -p) 2>/dev/null; wait; rm -rf "$run"' EXIT
sed -e "s|@RUN@|$run|g; s|@ROOT@|$here/src|; s|@PORT@|${PORT:-8080}|; s|@FASTCGI_PORT@|${FASTCGI_PORT:-9000}|" \
    "$here/nginx.conf" > "$run/nginx.conf"
fastcgi-mono-server4 --applications=/:"$here/src" --socket=tcp:127.0.0.1:"${FASTCGI_PORT:-9000}" &
nginx -e stderr -p "$run" -c "$run/nginx.conf" &
wait -n
