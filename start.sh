#!/usr/bin/env bash
# Builds the site, installs its browser libraries (src/package.json) and serves it on 127.0.0.1 until Ctrl+C: Mono's ASP.NET (fastcgi-mono-server4) behind nginx.
# PORT (8080 unless set) is where it listens; TV_DATA_DIR (src/App_Data unless set) holds the database and the error log.
# The database is made from src/App_Data/schema.sql when it is missing.
set -euo pipefail
root=$(cd "$(dirname "$0")" && pwd)
port=${PORT:-8080}
export TV_DATA_DIR=${TV_DATA_DIR:-$root/src/App_Data}
dotnet build "$root/src/App.vbproj" -nologo -v quiet
npm ci --prefix "$root/src" --no-audit --no-fund --loglevel=error
mkdir -p "$TV_DATA_DIR"
[ -f "$TV_DATA_DIR/TVDisplay.db" ] || sqlite3 "$TV_DATA_DIR/TVDisplay.db" < "$root/src/App_Data/schema.sql"
run=$(mktemp -d)
cat > "$run/nginx.conf" <<EOF
daemon off;
user $(id -un);
pid $run/nginx.pid;
events {}
http {
    access_log off;
    charset utf-8;
    client_body_temp_path $run/body;
    fastcgi_temp_path $run/fastcgi;
    server {
        listen 127.0.0.1:$port;
        root $root/src;
        location / {
            include /etc/nginx/fastcgi_params;
            fastcgi_param PATH_INFO "";
            fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
            fastcgi_pass unix:$run/fastcgi.socket;
        }
    }
}
EOF
trap 'kill $(jobs -p) 2>/dev/null; rm -rf "$run"' EXIT
PATH="$root/stubs:$PATH" fastcgi-mono-server4 /applications=/:"$root/src" /socket=unix /filename="$run/fastcgi.socket" &
nginx -e "$run/error.log" -c "$run/nginx.conf" &
echo "Serving http://127.0.0.1:$port/TV/TVDisplaySystems.aspx (Ctrl+C stops)"
wait -n
