#!/usr/bin/env bash
# Builds GALRAVIK, then serves it on http://127.0.0.1:${PORT:-8080}/ with the SQL Server stand-in,
# fastcgi-mono-server4 and nginx; stopping this script stops all three.
# RENROLIO_DB: SQLite file of the database (default src/App_Data/RENROLIO.db, made from RENROLIO.sql).
set -euo pipefail
root=$(cd "$(dirname "$0")" && pwd)
port=${PORT:-8080}
export PATH="$root/stubs:$PATH" RENROLIO_DB=${RENROLIO_DB:-$root/src/App_Data/RENROLIO.db}
run=$(mktemp -d)
fcgi=$(python3 -c "import socket; s=socket.socket(); s.bind((\"127.0.0.1\", 0)); print(s.getsockname()[1])")
pids=()
stop() { kill "${pids[@]}" 2>/dev/null || true; wait 2>/dev/null || true; rm -rf "$run"; }
trap stop EXIT
trap 'exit 0' INT TERM

dotnet build "$root/src/GALRAVIK.vbproj" -nologo -v q
if [ -d "$root/stubs/SqlServer" ]; then
  dotnet build "$root/stubs/SqlServer" -nologo -v q -o "$root/stubs/SqlServer/bin/out"
  dotnet "$root/stubs/SqlServer/bin/out/SqlServer.dll" "$root/src/App_Data/RENROLIO.sql" & pids+=($!)
fi

fastcgi-mono-server4 /applications=/:"$root/src" /socket=tcp:127.0.0.1:$fcgi /loglevels=Error > "$run/fcgi.log" 2>&1 & pids+=($!)
cat > "$run/nginx.conf" <<CONF
daemon off;
pid $run/nginx.pid;
error_log stderr;
events {}
http {
  access_log off;
  client_body_temp_path $run; fastcgi_temp_path $run; proxy_temp_path $run; uwsgi_temp_path $run; scgi_temp_path $run;
  server {
    listen 127.0.0.1:$port;
    root $root/src;
    location / {
      fastcgi_pass 127.0.0.1:$fcgi;
      include /etc/nginx/fastcgi_params;
      fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
      fastcgi_param PATH_INFO "";
    }
  }
}
CONF
nginx -c "$run/nginx.conf" & pids+=($!)
echo "GALRAVIK: http://127.0.0.1:$port/"
wait -n "${pids[@]}"
