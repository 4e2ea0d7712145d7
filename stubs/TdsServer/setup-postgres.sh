#!/usr/bin/env bash
# Part of the SQL Server stand-in: starts Debian's PostgreSQL (making its cluster where there is
# none), creates the login USER with PASSWORD where it is missing, and each DATABASE that is
# missing, with the FE schema loaded.  Usage: setup-postgres.sh USER PASSWORD DATABASE...
set -euo pipefail
user=$1 password=$2; shift 2
version=$(ls /usr/lib/postgresql | sort -n | tail -1)
pg_lsclusters -h | grep -q "^$version main" || pg_createcluster "$version" main
pg_ctlcluster "$version" main start 2>/dev/null || pg_ctlcluster "$version" main status >/dev/null
as_pg() { su postgres -c "$*"; }
until as_pg "pg_isready -q"; do sleep 1; done
[ "$(as_pg "psql -tAc \"select 1 from pg_roles where rolname = '$user'\"")" = 1 ] ||
  as_pg "psql -qc \"create role \\\"$user\\\" login password '$password'\""
for db in "$@"; do
  [ "$(as_pg "psql -tAc \"select 1 from pg_database where datname = '$db'\"")" = 1 ] && continue
  as_pg "createdb -O '$user' '$db'"
  PGPASSWORD=$password psql -q -v ON_ERROR_STOP=1 -h 127.0.0.1 -U "$user" -d "$db" -f "$(dirname "$0")/fe_schema.sql"
done
