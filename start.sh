#!/usr/bin/env bash
# Builds the site and starts it on 127.0.0.1: PostgreSQL with the schema loaded, then Mono's ASP.NET
# (fastcgi-mono-server4) behind nginx. Run again, it stops the earlier server first.
set -euo pipefail
cd "$(dirname "$0")"
root=$PWD
run=$root/.run
port=${PORT:-8080}
fastcgi_port=${FASTCGI_PORT:-9000}
mkdir -p "$run"

dotnet build src/App.vbproj -nologo -v quiet -clp:NoSummary
npm ci --no-audit --no-fund --silent
js=src/jqueryui/js
css=src/jqueryui/css/cupertino
mkdir -p "$js" "$css"
cp node_modules/jquery/jquery.js "$js/jquery-1.9.0.js"
cp node_modules/jquery-ui-dist/jquery-ui.js "$js/jquery-ui-1.10.0.custom.js"
cp node_modules/jquery-ui-dist/jquery-ui.css "$css/jquery-ui-1.10.0.custom.css"
cp -r node_modules/jquery-ui-dist/images "$css/"
cp node_modules/datatables/media/js/jquery.dataTables.js "$js/"
cp node_modules/datejs/lib/date.js "$js/"
cp stubs/Login.aspx src/Login.aspx

pg_ctlcluster 15 main start >/dev/null 2>&1 || true
su postgres -c "psql -qtc \"SELECT 1 FROM pg_roles WHERE rolname = 'lab'\"" | grep -q 1 ||
    su postgres -c "psql -qc \"CREATE ROLE lab LOGIN PASSWORD 'lab'\""
su postgres -c "psql -qtc \"SELECT 1 FROM pg_database WHERE datname = 'lab'\"" | grep -q 1 ||
    su postgres -c "psql -qc 'CREATE DATABASE lab OWNER lab'"
PGPASSWORD=lab PGOPTIONS="-c client_min_messages=warning" psql -h 127.0.0.1 -U lab -d lab -q -v ON_ERROR_STOP=1 -f stubs/oracle.sql -f src/db/schema.sql

for name in fastcgi nginx; do
    [ -f "$run/$name.pid" ] && kill "$(cat "$run/$name.pid")" 2>/dev/null || true
done
sleep 1
PATH=$root/stubs:$PATH setsid fastcgi-mono-server4 /applications=/:"$root/src" \
    /socket=tcp:127.0.0.1:$fastcgi_port >"$run/fastcgi.log" 2>&1 </dev/null &
echo $! >"$run/fastcgi.pid"
cat >"$run/nginx.conf" <<CONF
user root;
pid $run/nginx.pid;
error_log $run/nginx-error.log;
events {}
http {
    access_log $run/nginx-access.log;
    client_body_temp_path $run/body;
    fastcgi_temp_path $run/fastcgi;
    server {
        listen 127.0.0.1:$port;
        root $root/src;
        location / {
            fastcgi_pass 127.0.0.1:$fastcgi_port;
            include /etc/nginx/fastcgi_params;
            fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
            fastcgi_param PATH_INFO "";
        }
    }
}
CONF
nginx -c "$run/nginx.conf" -p "$run"

address=http://127.0.0.1:$port
for _ in $(seq 60); do
    curl -sf -o /dev/null "$address/Login.aspx" && break
    sleep 1
done
echo "Site: $address/LabResult/SampleCancellation.aspx (sign in at $address/Login.aspx)"
