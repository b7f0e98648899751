#!/usr/bin/env bash
# Starts the site on http://localhost:17330 : the SQL Server stand-in, Mono's FastCGI server and
# nginx. Builds first. Ctrl+C stops all three.
# ADMIN_DATA (default: ./data) holds the database and the site folder, whose path contains
# "Projekty" so that Init.Initialize takes its development branch; photos go to its www/foto.
set -euo pipefail
repo=$(cd "$(dirname "$0")" && pwd)
data=$(mkdir -p "${ADMIN_DATA:-$repo/data}" && cd "${ADMIN_DATA:-$repo/data}" && pwd)
site=$data/Projekty/Admin

if [ "${ADMIN_NO_BUILD:-}" = "" ]; then
  dotnet build "$repo/src/Admin.vbproj" -nologo -v q >/dev/null
  dotnet build "$repo/stubs/SqlServer/SqlServer.vbproj" -nologo -v q >/dev/null
fi

mkdir -p "$site/www/foto" "$data/run"
for f in "$repo"/src/*; do
  case "$(basename "$f")" in obj|www) continue ;; esac
  ln -sfn "$f" "$site/$(basename "$f")"
done

pids=()
stop() { trap - INT TERM EXIT; kill "${pids[@]}" 2>/dev/null || true; wait 2>/dev/null || true; }
trap stop INT TERM EXIT

dotnet "$repo/stubs/SqlServer/bin/SqlServer.dll" 17331 "$data/admin.db" "$repo/src/App_Data/Schema.sql" &
pids+=($!)
until (echo >/dev/tcp/127.0.0.1/17331) 2>/dev/null; do
  kill -0 "${pids[0]}" 2>/dev/null || exit 1
  sleep 0.2
done

MONO_IOMAP=all fastcgi-mono-server4 /applications=/:"$site" /socket=tcp:127.0.0.1:17332 \
  /printlog=false >"$data/run/mono.log" 2>&1 &
pids+=($!)

cat >"$data/run/nginx.conf" <<CONF
worker_processes 1;
pid $data/run/nginx.pid;
error_log $data/run/nginx-error.log;
events { worker_connections 64; }
http {
  access_log off;
  client_max_body_size 50m;
  client_body_temp_path $data/run/body;
  fastcgi_temp_path $data/run/fastcgi;
  proxy_temp_path $data/run/proxy;
  uwsgi_temp_path $data/run/uwsgi;
  scgi_temp_path $data/run/scgi;
  include /etc/nginx/mime.types;
  server {
    listen 127.0.0.1:17330;
    server_name localhost;
    root $site;
    location /Foto/ { alias $site/www/foto/; }
    location / {
      include /etc/nginx/fastcgi_params;
      fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
      fastcgi_param PATH_INFO "";
      fastcgi_pass 127.0.0.1:17332;
    }
  }
}
CONF
nginx -c "$data/run/nginx.conf" -g 'daemon off;' &
pids+=($!)

for _ in $(seq 1 120); do
  if curl -sf -o /dev/null "http://localhost:17330/Prihlasit.html"; then break; fi
  sleep 1
done
echo "Admin: http://localhost:17330/ (Ctrl+C stops)"
wait -n "${pids[@]}"
