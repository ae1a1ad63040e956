#!/usr/bin/env bash
# Builds the site, creates its database from src/App_Data/schema.sql if it is missing, and serves
# it on 127.0.0.1:$PORT (default 8080) through Mono's FastCGI server behind nginx, with stubs/
# first on PATH for the page compiler. `./start.sh stop` stops the one on $PORT.
set -e
root=$(cd "$(dirname "$0")" && pwd)
port=${PORT:-8080}
run=$root/.run/$port
stop() {
  for p in nginx mono; do
    [ -f "$run/$p.pid" ] && kill "$(cat "$run/$p.pid")" 2>/dev/null || true
    rm -f "$run/$p.pid"
  done
}
stop
[ "$1" = stop ] && exit 0
dotnet build "$root/src/CakeThatIBaked.vbproj" -nologo -v q
db=$root/src/App_Data/CakeThatIBaked.db
[ -f "$db" ] || sqlite3 "$db" < "$root/src/App_Data/schema.sql" > /dev/null
mkdir -p "$run"
rm -f "$run/fcgi.sock"
PATH=$root/stubs:$PATH MONO_IOMAP=all nohup fastcgi-mono-server4 /applications=/:"$root/src" \
  /socket=unix:"$run/fcgi.sock" > "$run/mono.log" 2>&1 &
echo $! > "$run/mono.pid"
cat > "$run/nginx.conf" <<EOF
user root;
worker_processes 1;
pid $run/nginx.pid;
error_log $run/nginx.log;
events { worker_connections 64; }
http {
  access_log off;
  client_max_body_size 20m;
  client_body_temp_path $run/body;
  fastcgi_temp_path $run/fastcgi;
  proxy_temp_path $run/proxy;
  uwsgi_temp_path $run/uwsgi;
  scgi_temp_path $run/scgi;
  server {
    listen 127.0.0.1:$port;
    root $root/src;
    location = / { return 302 /list.aspx; }
    location / {
      include /etc/nginx/fastcgi_params;
      fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
      fastcgi_param PATH_INFO "";
      fastcgi_pass unix:$run/fcgi.sock;
    }
  }
}
EOF
nginx -c "$run/nginx.conf" 2>/dev/null
for _ in $(seq 120); do
  curl -sf -o /dev/null "http://127.0.0.1:$port/About.aspx" && break
  sleep 1
done
curl -sf -o /dev/null "http://127.0.0.1:$port/About.aspx" || { echo "the site did not start: see $run/mono.log"; stop; exit 1; }
echo "CakeThatIBaked runs at http://127.0.0.1:$port/"
