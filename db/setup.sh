#!/usr/bin/env bash
# PostgreSQL stands in for SQL Server: starts the local cluster, makes the role and database that the
# program's app.config names, and loads the SQL Server stand-in functions and the schema.
set -euo pipefail
cd "$(dirname "$0")/.."
ver=$(ls /usr/lib/postgresql | sort -V | tail -n 1)
pg_ctlcluster "$ver" main status >/dev/null 2>&1 || pg_ctlcluster "$ver" main start
sql() { su postgres -c "psql -tAc \"$1\""; }
[ "$(sql "select 1 from pg_roles where rolname = 'yg'")" = 1 ] || sql "create role yg login password 'yg'"
[ "$(sql "select 1 from pg_database where datname = 'ygslgj'")" = 1 ] || su postgres -c "createdb -O yg -E UTF8 -T template0 ygslgj"
PGPASSWORD=yg psql -q -v ON_ERROR_STOP=1 -h localhost -U yg ygslgj -f stubs/SqlServerFunctions/sqlserver.sql -f db/schema.sql 2>&1 | grep -v NOTICE || true
