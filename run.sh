#!/usr/bin/env bash
# Builds the site, sets up its database and runs it under Mono's FastCGI server behind nginx on 127.0.0.1.
#   bash run.sh        starts the site and keeps it running until stopped (Ctrl+C)
#   bash run.sh test   starts PostgreSQL and the site, runs the tests, then stops the site
# Settings: PORT (the site, 8080) and FCGI_PORT (between nginx and Mono, 9000).
set -euo pipefail
root=$(cd "$(dirname "$0")" && pwd)
cd "$root"
PORT=${PORT:-8080}
FCGI_PORT=${FCGI_PORT:-9000}
export PATH="$root/stubs:$PATH" MONO_IOMAP=all SITE_URL="http://127.0.0.1:$PORT/"
run=$root/.run
mkdir -p "$run"

# Database: PostgreSQL stands in for the hospital's database server.
service postgresql start >/dev/null
psql_admin() { su postgres -c "psql -qtAc \"$1\""; }
[ "$(psql_admin "SELECT 1 FROM pg_roles WHERE rolname = 'hospital'")" = 1 ] ||
    psql_admin "CREATE ROLE hospital LOGIN PASSWORD 'hospital'"
[ "$(psql_admin "SELECT 1 FROM pg_database WHERE datname = 'hospital'")" = 1 ] ||
    psql_admin "CREATE DATABASE hospital OWNER hospital"
PGPASSWORD=hospital PGOPTIONS="-c client_min_messages=warning" psql -q -h 127.0.0.1 -U hospital -d hospital -v ON_ERROR_STOP=1 -f db/schema.sql

# Build: the script libraries, the sign-in stand-in and the page's assembly in src/bin.
npm install --no-audit --no-fund --silent
mkdir -p src/lib
cp node_modules/jquery/dist/jquery.min.js node_modules/jquery-ui/dist/jquery-ui.min.js src/lib/
cp stubs/Login.aspx src/
dotnet build src/App.vbproj -nologo -v q

# Site
cat > "$run/nginx.conf" <<EOF
daemon off;
pid $run/nginx.pid;
error_log $run/nginx-error.log;
events {}
http {
    access_log off;
    client_body_temp_path $run/body;
    fastcgi_temp_path $run/fastcgi;
    server {
        listen 127.0.0.1:$PORT;
        root $root/src;
        location / {
            include /etc/nginx/fastcgi_params;
            fastcgi_param PATH_INFO "";
            fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
            fastcgi_pass 127.0.0.1:$FCGI_PORT;
        }
    }
}
EOF
fastcgi-mono-server4 /applications=/:"$root/src" /socket=tcp:127.0.0.1:$FCGI_PORT > "$run/mono.log" 2>&1 &
mono_pid=$!
nginx -c "$run/nginx.conf" &
nginx_pid=$!
trap 'kill $nginx_pid $mono_pid 2>/dev/null || true' EXIT
for _ in $(seq 60); do
    curl -s -o /dev/null "${SITE_URL}Login.aspx" && break
    sleep 1
done
echo "Site: ${SITE_URL}Disbillpayeealloc.aspx (sign in as ADMIN)"

if [ "${1:-}" = test ]; then
    dotnet test tests --nologo
else
    wait $mono_pid
fi
