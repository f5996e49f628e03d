#!/bin/sh
# Builds src/, starts PostgreSQL (creating the database when it is missing), then (re)starts the site:
# fastcgi-mono-server4 serving src/ behind nginx on http://127.0.0.1:8080/.
set -e
cd "$(dirname "$0")"
root=$(pwd)
dotnet build src/App.vbproj -nologo -v q
service postgresql start
sql() { (cd / && runuser -u postgres -- psql -qtAc "$1"); }
[ "$(sql "SELECT 1 FROM pg_roles WHERE rolname = 'sites'")" = 1 ] || sql "CREATE USER sites PASSWORD 'sites'"
if [ "$(sql "SELECT 1 FROM pg_database WHERE datname = 'sites'")" != 1 ]; then
    sql "CREATE DATABASE sites OWNER sites"
    PGPASSWORD=sites psql -q -h 127.0.0.1 -U sites -d sites -f src/App_Data/schema.sql
fi
mkdir -p .run
for p in .run/mono.pid .run/nginx.pid; do
    [ -f $p ] && kill "$(cat $p)" 2>/dev/null && sleep 1
    rm -f $p
done
(cd src && PATH="$root/stubs:$PATH" setsid fastcgi-mono-server4 /applications=/:"$root/src" \
    /socket=tcp:127.0.0.1:9000 > "$root/.run/mono.log" 2>&1 & echo $! > "$root/.run/mono.pid")
nginx -p "$root" -c nginx.conf
for i in $(seq 120); do
    case $(curl -s -o /dev/null -w '%{http_code}' http://127.0.0.1:8080/default.aspx) in 000|5*) ;; *) exit 0;; esac
    sleep 1
done
echo "the site did not answer; see .run/" >&2
exit 1
