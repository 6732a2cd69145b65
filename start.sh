#!/usr/bin/env bash
# Starts the page: PostgreSQL with the schema, the build, fastcgi-mono-server4 on src/ and nginx on 127.0.0.1:8080.
set -e
cd "$(dirname "$0")"
root=$PWD
mkdir -p .run
export MONO_IOMAP=all

service postgresql start
psql_admin() { su postgres -c "psql -qtAc \"$1\""; }
[ "$(psql_admin "SELECT 1 FROM pg_roles WHERE rolname = 'passessment'")" = 1 ] ||
    psql_admin "CREATE ROLE passessment LOGIN PASSWORD 'passessment'"
[ "$(psql_admin "SELECT 1 FROM pg_database WHERE datname = 'passessment'")" = 1 ] ||
    psql_admin "CREATE DATABASE passessment OWNER passessment"
PGPASSWORD=passessment psql -h 127.0.0.1 -U passessment -d passessment -q -v ON_ERROR_STOP=1 -f src/App_Data/schema.sql

dotnet build src/App.vbproj
dotnet build stubs/Login.vbproj

for p in .run/nginx.pid .run/fastcgi.pid; do
    [ -f "$p" ] && kill "$(cat "$p")" 2>/dev/null || true
    rm -f "$p"
done
sleep 1
nohup fastcgi-mono-server4 /socket=tcp:127.0.0.1:9000 /applications=/:"$root/src" > .run/fastcgi.log 2>&1 &
echo $! > .run/fastcgi.pid
nginx -p "$root/.run" -c "$root/host/nginx.conf"

url=http://127.0.0.1:8080/PAssessment/PAssessmentHome.aspx
for i in $(seq 60); do
    curl -s -o /dev/null "$url" && break
    sleep 1
done
curl -s -o /dev/null "$url"
echo "Serving $url"
