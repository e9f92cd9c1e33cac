#!/usr/bin/env bash
# Starts the suite's private PostgreSQL cluster (initdb into $SUITE_SCRATCH/pg, port $SUITE_PGPORT, trust on
# 127.0.0.1), creates one database per db/<name>.sql and loads it, and writes $ODBCINI from db/odbc.ini.
# With "reset" the databases are dropped and loaded again.
set -eu
here=$(cd "$(dirname "$0")" && pwd)
. "$here/env.sh"
bin=$(ls -d /usr/lib/postgresql/*/bin | sort -V | tail -1)
data=$SUITE_SCRATCH/pg
mkdir -p "$SUITE_SCRATCH"
as() { if [ "$(id -u)" = 0 ]; then runuser -u postgres -- "$@"; else "$@"; fi; }
if [ ! -f "$data/PG_VERSION" ]; then
  mkdir -p "$data"; [ "$(id -u)" = 0 ] && chown postgres "$data" "$SUITE_SCRATCH"
  as "$bin/initdb" -D "$data" -U postgres -A trust -E UTF8 --locale=C >/dev/null
fi
if ! as "$bin/pg_ctl" -D "$data" status >/dev/null 2>&1; then
  as "$bin/pg_ctl" -D "$data" -l "$data/log" -w \
    -o "-p $SUITE_PGPORT -c listen_addresses=127.0.0.1 -k /tmp" start >/dev/null
fi
sed "s/@PORT@/$SUITE_PGPORT/" "$here/odbc.ini" > "$ODBCINI"
psql="psql -q -X -v ON_ERROR_STOP=1 -h 127.0.0.1 -p $SUITE_PGPORT -U postgres"
for f in "$here"/*.sql; do
  name=$(basename "$f" .sql)
  exists=$($psql -tAc "select 1 from pg_database where datname='$name'" postgres)
  if [ "${1:-}" = reset ] && [ -n "$exists" ]; then $psql -c "drop database \"$name\" with (force)" postgres; exists=""; fi
  if [ -z "$exists" ]; then
    $psql -c "create database \"$name\"" postgres
    $psql -f "$f" "$name" >/dev/null
  fi
done
