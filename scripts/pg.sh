#!/bin/bash
# Starts MT2203's PostgreSQL cluster, kept in .pgdata (git-ignored), on 127.0.0.1 port
# $MT2203_PGPORT (54329 unless set), and creates database $1 (mt2203 unless given) with the schema
# src/SQL/MT2203.sql when it is new. The server runs as user postgres.
set -e
top=$(cd "$(dirname "$0")/.." && pwd)
port=${MT2203_PGPORT:-54329}
bin=$(ls -d /usr/lib/postgresql/*/bin | sort -V | tail -1)
data=$top/.pgdata
as_pg() { if [ "$(id -u)" = 0 ]; then su postgres -s /bin/sh -c "$1"; else sh -c "$1"; fi; }
# Where user postgres cannot reach the checkout, the cluster lives under /tmp instead.
as_pg "test -x '$top'" 2>/dev/null || data=/tmp/mt2203-pgdata-$port
if [ ! -f "$data/PG_VERSION" ]; then
  mkdir -p "$data"
  [ "$(id -u)" = 0 ] && chown postgres "$data"
  as_pg "$bin/initdb -D '$data' -U postgres --auth=trust -E UTF8 --locale=C.UTF-8" >/dev/null
fi
if ! as_pg "$bin/pg_ctl -D '$data' status" >/dev/null 2>&1; then
  as_pg "$bin/pg_ctl -D '$data' -l '$data/server.log' -w -o \"-h 127.0.0.1 -p $port -k '$data'\" start" >/dev/null
fi
db=${1:-mt2203}
psql="psql -q -h 127.0.0.1 -p $port -U postgres"
if [ -z "$($psql -d postgres -tAc "SELECT 1 FROM pg_database WHERE datname = '$db'")" ]; then
  $psql -d postgres -c "CREATE DATABASE $db"
  $psql -d "$db" -v ON_ERROR_STOP=1 -f "$top/src/SQL/MT2203.sql"
fi
