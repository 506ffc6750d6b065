#!/bin/bash
# Builds the site and the sign-in stand-in, brings up PostgreSQL with the site's database and
# serves the site at http://127.0.0.1:8080/ (fastcgi-mono-server4 behind nginx).
# "bash site.sh" serves until stopped; "bash site.sh test" runs the tests instead, then stops.
set -e
cd "$(dirname "$0")"
ROOT=$PWD
dotnet build src/App.vbproj
dotnet build stubs/Login.vbproj

service postgresql start
db() { runuser -u postgres -- psql -qtAc "$1"; }
until db "SELECT 1" >/dev/null 2>&1; do sleep 1; done
[ "$(db "SELECT 1 FROM pg_roles WHERE rolname = 'labdash'")" = 1 ] || db "CREATE ROLE labdash LOGIN PASSWORD 'labdash'"
[ "$(db "SELECT 1 FROM pg_database WHERE datname = 'labdash'")" = 1 ] || db "CREATE DATABASE labdash OWNER labdash"
PGPASSWORD=labdash psql -q -h 127.0.0.1 -U labdash -d labdash -f src/App_Data/schema.sql

RUN=$(mktemp -d)
cat > "$RUN/nginx.conf" <<CONF
pid $RUN/nginx.pid;
error_log $RUN/error.log;
events {}
http {
    access_log off;
    client_body_temp_path $RUN; proxy_temp_path $RUN; fastcgi_temp_path $RUN; uwsgi_temp_path $RUN; scgi_temp_path $RUN;
    server {
        listen 127.0.0.1:8080;
        root $ROOT/src;
        location / {
            include /etc/nginx/fastcgi_params;
            fastcgi_param PATH_INFO "";
            fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
            fastcgi_pass 127.0.0.1:9000;
        }
    }
}
CONF
export MONO_IOMAP=all
fastcgi-mono-server4 /applications=/:"$ROOT/src" /socket=tcp:127.0.0.1:9000 > "$RUN/mono.log" 2>&1 &
MONO=$!
nginx -c "$RUN/nginx.conf" -p "$RUN"
trap 'kill $MONO; nginx -c "$RUN/nginx.conf" -p "$RUN" -s stop; rm -rf "$RUN"' EXIT
until curl -s -o /dev/null http://127.0.0.1:8080/Login.aspx; do sleep 1; done
echo "Serving http://127.0.0.1:8080/LabResult/LabDashboardTestDetails.aspx?Type=gtTwoHrs"
if [ "$1" = test ]; then
    dotnet test tests
else
    wait $MONO
fi
