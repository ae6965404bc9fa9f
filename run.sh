#!/usr/bin/env bash
# Starts PostgreSQL (creating the role, the database and the schema where they are missing), builds
# src/ and serves it through fastcgi-mono-server4 behind nginx on http://127.0.0.1:8080/ until stopped.
# ./run.sh test: the same with the site in the background, then the tests; stops what it started.
set -e
cd "$(dirname "$0")"
root=$PWD
service postgresql start
sql() { su postgres -c "psql -qtAc \"$1\""; }
[ "$(sql "SELECT 1 FROM pg_roles WHERE rolname = 'cas'")" = 1 ] || sql "CREATE ROLE cas LOGIN PASSWORD 'cas'"
if [ "$(sql "SELECT 1 FROM pg_database WHERE datname = 'cas'")" != 1 ]; then
    sql "CREATE DATABASE cas OWNER cas"
    PGPASSWORD=cas psql -q -h 127.0.0.1 -U cas -d cas -v ON_ERROR_STOP=1 -f db/schema.sql
fi
dotnet build src/App.vbproj
mkdir -p /tmp/expiryitem
cat > /tmp/expiryitem/nginx.conf <<CONF
pid /tmp/expiryitem/nginx.pid;
error_log stderr;
events {}
http {
    access_log off;
    server {
        listen 127.0.0.1:8080;
        root $root/src;
        location / {
            include /etc/nginx/fastcgi_params;
            fastcgi_param PATH_INFO "";
            fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
            fastcgi_pass 127.0.0.1:9000;
        }
    }
}
CONF
fastcgi-mono-server4 /applications=/:"$root/src" /socket=tcp:127.0.0.1:9000 &
trap 'kill %1; nginx -c /tmp/expiryitem/nginx.conf -s stop; [ "$1" != test ] || service postgresql stop' EXIT
nginx -c /tmp/expiryitem/nginx.conf
until (exec 3<>/dev/tcp/127.0.0.1/9000) 2>/dev/null; do sleep 1; done
if [ "$1" = test ]; then
    dotnet test tests
else
    wait
fi
