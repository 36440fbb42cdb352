#!/bin/sh
# Starts Debian's PostgreSQL 15 (installed, not installed here) and makes what the SQL Server stand-in
# (stubs/ADODB) connects to: the roles lfsa (the services' login) and sa (the administrator, who may
# create databases and logins), and the database "sqlserver" with the schemas of schema.sql, owned by lfsa.
# lfsa's password is the one the services' installer derives for the server 127.0.0.1 (GenerateHash:
# MD5 as base64). SA_PASSWORD (default sa) sets sa's. Run as root.
set -e
cd "$(dirname "$0")"
pg_ctlcluster 15 main start 2>/dev/null || pg_ctlcluster 15 main status >/dev/null
runuser -u postgres -- psql -q -v ON_ERROR_STOP=1 -v sa="${SA_PASSWORD:-sa}" <<'SQL'
SELECT 'CREATE ROLE lfsa LOGIN' WHERE NOT EXISTS (SELECT 1 FROM pg_roles WHERE rolname = 'lfsa') \gexec
SELECT 'CREATE ROLE sa LOGIN SUPERUSER' WHERE NOT EXISTS (SELECT 1 FROM pg_roles WHERE rolname = 'sa') \gexec
SELECT format('ALTER ROLE lfsa PASSWORD %L', encode(decode(md5('127.0.0.1'), 'hex'), 'base64')) \gexec
ALTER ROLE sa PASSWORD :'sa';
SELECT 'CREATE DATABASE sqlserver OWNER lfsa' WHERE NOT EXISTS (SELECT 1 FROM pg_database WHERE datname = 'sqlserver') \gexec
SQL
if [ -z "$(runuser -u postgres -- psql -d sqlserver -tAc "SELECT 1 FROM pg_namespace WHERE nspname = 'lfevents'")" ]; then
  runuser -u postgres -- psql -q -v ON_ERROR_STOP=1 -d sqlserver -c 'SET ROLE lfsa' -f schema.sql >/dev/null
fi
