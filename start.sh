#!/bin/bash
# Starts PostgreSQL, creates the database where missing, builds and serves the site.
set -e
cd "$(dirname "$0")"
pg_ctlcluster 15 main start 2>/dev/null || true
su postgres -c "psql -qc \"CREATE ROLE store LOGIN PASSWORD 'store'\"" 2>/dev/null || true
su postgres -c "createdb -O store store" 2>/dev/null && PGPASSWORD=store psql -q -h localhost -U store store -f db/schema.sql
dotnet build src/App.vbproj
nginx -c "$PWD/nginx.conf"
PATH="$PWD/stubs:$PATH" exec fastcgi-mono-server4 /applications=/:"$PWD/src" /socket=tcp:127.0.0.1:9000
