#!/usr/bin/env bash
# Stand-in for the Oracle server: starts the local PostgreSQL when it is not running, then creates the
# role and database sk5004 and loads stubs/db/schema.sql (tables and seed data) afresh.
set -e
here=$(cd "$(dirname "$0")" && pwd)
if ! pg_lsclusters -h | grep -q online; then
  pg_ctlcluster "$(pg_lsclusters -h | awk 'NR==1{print $1}')" main start
fi
su postgres -c "psql -qtAc \"SELECT 1 FROM pg_roles WHERE rolname='sk5004'\"" | grep -q 1 ||
  su postgres -c "psql -qc \"CREATE ROLE sk5004 LOGIN PASSWORD 'sk5004'\""
su postgres -c "psql -qtAc \"SELECT 1 FROM pg_database WHERE datname='sk5004'\"" | grep -q 1 ||
  su postgres -c "createdb -O sk5004 sk5004"
PGPASSWORD=sk5004 PGOPTIONS="-c client_min_messages=warning" psql -q -v ON_ERROR_STOP=1 -h localhost -U sk5004 -d sk5004 -f "$here/schema.sql"
