#!/usr/bin/env bash
# Builds the page and serves src/ on 127.0.0.1: Debian's nginx in front of mono-fastcgi-server4.
# Setting: BRIVALIA_PORT (default 8080). "./start.sh stop" stops both servers.
set -euo pipefail
root=$(cd "$(dirname "$0")" && pwd)
run="$root/.run"
port="${BRIVALIA_PORT:-8080}"

for name in nginx fastcgi; do
  if [ -f "$run/$name.pid" ]; then
    kill "$(cat "$run/$name.pid")" 2>/dev/null || true
    rm -f "$run/$name.pid"
  fi
done
[ "${1:-}" = stop ] && exit 0

dotnet build "$root/src/BrivaLia.vbproj" -nologo -v quiet
mkdir -p "$run/tmp"
rm -f "$run/fastcgi.sock"
nohup fastcgi-mono-server4 --applications=/:"$root/src" --socket=unix:"$run/fastcgi.sock" \
  >"$run/fastcgi.log" 2>&1 &
echo $! >"$run/fastcgi.pid"
for _ in $(seq 100); do [ -S "$run/fastcgi.sock" ] && break; sleep 0.2; done
chmod 666 "$run/fastcgi.sock"

cat >"$run/nginx.conf" <<CONF
pid $run/nginx.pid;
error_log $run/nginx-error.log;
events {}
http {
  access_log off;
  client_body_temp_path $run/tmp;
  fastcgi_temp_path $run/tmp;
  server {
    listen 127.0.0.1:$port;
    root $root/src;
    index ReportView.aspx;
    location / {
      include /etc/nginx/fastcgi_params;
      fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
      fastcgi_param PATH_INFO "";
      fastcgi_pass unix:$run/fastcgi.sock;
    }
  }
}
CONF
nginx -p "$run" -e "$run/nginx-error.log" -c "$run/nginx.conf"

url="http://127.0.0.1:$port/ReportView.aspx"
for _ in $(seq 120); do curl -s -o /dev/null "$url" && break; sleep 0.5; done
echo "$url"
