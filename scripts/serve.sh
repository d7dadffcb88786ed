#!/usr/bin/env bash
# Serves a built site folder (default src) on 127.0.0.1:PORT (default 8080) until Ctrl-C: creates its database from
# App_Data/schema.sql and stubs/seed.sql when missing, then runs Mono's FastCGI host behind nginx.
set -euo pipefail
top=$(cd "$(dirname "$0")/.." && pwd)
site=$(cd "${1:-$top/src}" && pwd)
port=${2:-8080}
fastcgi=$((port + 1))
if [ ! -f "$site/App_Data/bulkpermissions.db" ]; then
    cat "$site/App_Data/schema.sql" "$top/stubs/seed.sql" | sqlite3 "$site/App_Data/bulkpermissions.db"
fi
mkdir -p "$site/App_Data/mail"
run=$(mktemp -d)
cat > "$run/nginx.conf" <<CONF
daemon off;
pid $run/nginx.pid;
error_log $run/error.log;
events {}
http {
    access_log off;
    client_body_temp_path $run/body;
    fastcgi_temp_path $run/fastcgi;
    server {
        listen 127.0.0.1:$port;
        root $site;
        location / {
            fastcgi_pass 127.0.0.1:$fastcgi;
            include /etc/nginx/fastcgi_params;
            fastcgi_param PATH_INFO "";
            fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
        }
    }
}
CONF
cd "$site"
fastcgi-mono-server4 "/applications=/:$site/" "/socket=tcp:127.0.0.1:$fastcgi" &
host=$!
nginx -p "$run" -c "$run/nginx.conf" &
proxy=$!
trap 'kill $host $proxy 2>/dev/null; wait; rm -rf "$run"' EXIT
trap 'exit 0' INT TERM
echo "Serving $site at http://127.0.0.1:$port/admin/passwords/bulkpermissions.aspx"
wait
