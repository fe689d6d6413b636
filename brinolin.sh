#!/bin/bash
# brinolin.sh start: builds everything, starts PostgreSQL (loading the schema into a new database),
#   the SQL Server stand-in, fastcgi-mono-server4 and nginx, and prints the address to open.
# brinolin.sh test: the same with a fresh database, then runs the tests and stops what it started.
# brinolin.sh stop: stops what start started.
set -e
cd "$(dirname "$0")"
root=$PWD
state=${BRINOLIN_STATE:-/tmp/brinolin}
# The stand-in's port is the one in web.config's dsn; nginx.conf names 8080 and 9000.
site=http://127.0.0.1:8080/default.aspx
tds_port=14330
pg_port=54330
pgbin=$(ls -d /usr/lib/postgresql/*/bin | sort -V | tail -1)
as_postgres() { if [ "$(id -u)" = 0 ]; then runuser -u postgres -- "$@"; else "$@"; fi; }

stop() {
    for p in nginx fastcgi sqlserver; do
        [ -f "$state/$p.pid" ] && kill "$(cat "$state/$p.pid")" 2>/dev/null || true
        rm -f "$state/$p.pid"
    done
    [ -f "$state/pg/postmaster.pid" ] && as_postgres "$pgbin/pg_ctl" -D "$state/pg" -m fast -w stop >/dev/null || true
}

start() {
    stop
    dotnet build brinolin.slnx
    mkdir -p "$state"
    [ "$1" = fresh ] && rm -rf "$state/pg"
    local new=
    if [ ! -d "$state/pg" ]; then
        mkdir "$state/pg"
        [ "$(id -u)" = 0 ] && chown postgres "$state/pg"
        as_postgres "$pgbin/initdb" -D "$state/pg" -U postgres -A trust -E UTF8 >/dev/null
        new=1
    fi
    as_postgres "$pgbin/pg_ctl" -D "$state/pg" -l "$state/pg/log" -w \
        -o "-p $pg_port -c listen_addresses=127.0.0.1 -c unix_socket_directories=''" start >/dev/null
    if [ -n "$new" ]; then
        psql -h 127.0.0.1 -p $pg_port -U postgres -qc "CREATE DATABASE brinolin"
        psql -h 127.0.0.1 -p $pg_port -U postgres -d brinolin -v ON_ERROR_STOP=1 -qf data/src/schema.sql
    fi
    dotnet stubs/sqlserver/bin/Debug/net10.0/sqlserver.dll $tds_port \
        "Host=127.0.0.1;Port=$pg_port;Username=postgres;Database=brinolin" >"$state/sqlserver.log" 2>&1 &
    echo $! >"$state/sqlserver.pid"
    fastcgi-mono-server4 /applications=/:"$root/web/src/" /socket=tcp:127.0.0.1:9000 >"$state/fastcgi.log" 2>&1 &
    echo $! >"$state/fastcgi.pid"
    nginx -p "$root/" -c nginx.conf -g "pid $state/nginx.pid; error_log $state/nginx.log;"
    for i in $(seq 120); do
        curl -sfo /dev/null -m 60 "$site" && break
        sleep 1
    done
}

case "$1" in
    start) start && echo "brinolin is at $site" ;;
    stop) stop ;;
    test) trap stop EXIT; start fresh; dotnet test tests/web.tests.vbproj --no-build ;;
    *) echo "usage: $0 start|test|stop"; exit 2 ;;
esac
