#!/usr/bin/env bash
# Installs what is missing, builds the site, starts PostgreSQL with the schema, and serves the
# site on http://127.0.0.1:8080/ (nginx + mono-fastcgi-server4, in the background).
set -euo pipefail
cd "$(dirname "$0")"
packages="mono-devel mono-fastcgi-server4 nginx-light postgresql"
if ! dpkg -s $packages >/dev/null 2>&1; then
    apt-get update -qq
    DEBIAN_FRONTEND=noninteractive apt-get install -y -qq $packages >/dev/null
fi
dotnet build src/UIGBA2Web.vbproj -nologo -v q

ver=$(ls /usr/lib/postgresql | sort -V | tail -n 1)
[ -d "/etc/postgresql/$ver/main" ] || pg_createcluster "$ver" main
pg_ctlcluster "$ver" main status >/dev/null || pg_ctlcluster "$ver" main start
sql() { su postgres -c "psql -qtAX -c \"$1\""; }
[ "$(sql "SELECT 1 FROM pg_roles WHERE rolname='gba2'")" = 1 ] || sql "CREATE ROLE gba2 LOGIN PASSWORD 'gba2'"
[ "$(sql "SELECT 1 FROM pg_database WHERE datname='gba2'")" = 1 ] || sql "CREATE DATABASE gba2 OWNER gba2"
for f in db/schema.sql stubs/tsql.sql; do
    PGPASSWORD=gba2 psql -q -v ON_ERROR_STOP=1 -h 127.0.0.1 -U gba2 -d gba2 -f "$f"
done

[ -f /tmp/gba2-nginx.pid ] && kill "$(cat /tmp/gba2-nginx.pid)" 2>/dev/null || true
pkill -f "fastcgi-mono-server4.exe" || true
sleep 1
export PATH="$PWD/stubs:$PATH"
nohup fastcgi-mono-server4 --applications=/:"$PWD/src" --socket=tcp:127.0.0.1:9000 >/tmp/gba2-fastcgi.log 2>&1 &
nginx -p "$PWD/" -c stubs/nginx.conf
# the first request compiles the pages: wait for it
for i in $(seq 1 120); do
    curl -sf -o /dev/null http://127.0.0.1:8080/FrmSearch.aspx && echo "site: http://127.0.0.1:8080/" && exit 0
    sleep 2
done
echo "the site did not answer; see /tmp/gba2-fastcgi.log" >&2
exit 1
