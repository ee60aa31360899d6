#!/bin/bash
# Stand-in server for the CRITERIA tables: starts PostgreSQL on this machine and creates the role
# and the database named by the uid and pwd of the DataAccess connection string, with schema.sql.
set -euo pipefail
cd "$(dirname "$0")"
service postgresql start >/dev/null
until su postgres -c "pg_isready -q"; do sleep 1; done
sql() { su postgres -c "psql -q -v ON_ERROR_STOP=1 $*"; }
if [ -z "$(sql -tAc "\"SELECT 1 FROM pg_roles WHERE rolname = '<DB_USER>'\"")" ]; then
    sql -c "\"CREATE ROLE \\\"<DB_USER>\\\" LOGIN PASSWORD '<DB_PASSWORD>'\""
    sql -c "\"CREATE DATABASE \\\"<DB_USER>\\\" OWNER \\\"<DB_USER>\\\"\""
    PGPASSWORD='<DB_PASSWORD>' psql -q -h 127.0.0.1 -U '<DB_USER>' -d '<DB_USER>' -v ON_ERROR_STOP=1 -f schema.sql
fi
