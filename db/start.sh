#!/bin/sh
# Starts PostgreSQL on this machine (localhost:5432, trust login) and loads db/schema.sql into the
# database sk5108, then any further .sql files named on the command line (e.g. db/sample.sql).
set -e
here=$(cd "$(dirname "$0")" && pwd)
PGBIN=$(ls -d /usr/lib/postgresql/*/bin | sort -V | tail -n 1)
DATA=${SK5108_PGDATA:-/tmp/sk5108-pg}
if [ "$(id -u)" = 0 ]; then AS="runuser -u postgres --"; else AS=""; fi
if [ ! -f "$DATA/PG_VERSION" ]; then
  mkdir -p "$DATA"; [ -n "$AS" ] && chown postgres "$DATA"
  $AS "$PGBIN/initdb" -D "$DATA" -A trust -E UTF8 --locale=C -U postgres >/dev/null
fi
if ! "$PGBIN/pg_isready" -q -h localhost -p 5432; then
  $AS "$PGBIN/pg_ctl" -D "$DATA" -l "$DATA/server.log" -w -o "-p 5432 -k $DATA -c listen_addresses=localhost" start >/dev/null
fi
psql() { "$PGBIN/psql" -h localhost -p 5432 -U postgres -v ON_ERROR_STOP=1 -q "$@"; }
psql -tc "SELECT 1 FROM pg_database WHERE datname = 'sk5108'" | grep -q 1 || psql -c "CREATE DATABASE sk5108"
for f in "$here/schema.sql" "$@"; do psql -d sk5108 -f "$f"; done
echo "PostgreSQL ready: database sk5108 on localhost:5432"
