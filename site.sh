#!/usr/bin/env bash
# Starts or stops the web application (site 002 with the forum as bbs/): fastcgi-mono-server4
# behind nginx on 127.0.0.1. Usage: bash site.sh start|stop
# Settings: PORT (default 8080), FCGI_PORT (default PORT+1), SITE (the site folder, default
# 002_Zendanex/src), RUN (folder for pids, logs and nginx files, default run/PORT).
set -e
root=$(cd "$(dirname "$0")" && pwd)
port=${PORT:-8080}
fport=${FCGI_PORT:-$((port + 1))}
site=$(cd "${SITE:-$root/002_Zendanex/src}" && pwd)
run=${RUN:-$root/run/$port}
stop() {
  for p in nginx fastcgi; do
    if [ -f "$run/$p.pid" ]; then kill "$(cat "$run/$p.pid")" 2>/dev/null || true; rm -f "$run/$p.pid"; fi
  done
}
case "$1" in
  stop) stop; exit 0 ;;
  start) ;;
  *) echo "usage: bash site.sh start|stop" >&2; exit 2 ;;
esac
stop
[ -f "$site/bin/Zendanex.dll" ] || dotnet build "$root/Zendanex.slnx"
[ -f "$site/db/global.asa" ] || sqlite3 "$site/db/global.asa" < "$site/db/global.sql"
mkdir -p "$run/tmp"
chmod 777 "$run/tmp"
PATH="$root/stubs:$PATH" MONO_IOMAP=all nohup fastcgi-mono-server4 "/applications=/:$site/" \
  "/socket=tcp:127.0.0.1:$fport" > "$run/fastcgi.log" 2>&1 &
echo $! > "$run/fastcgi.pid"
cat > "$run/nginx.conf" <<CONF
user $(id -un) $(id -gn);
pid $run/nginx.pid;
error_log $run/nginx-error.log;
events { worker_connections 64; }
http {
  access_log off;
  client_max_body_size 20m;
  client_body_temp_path $run/tmp/body;
  fastcgi_temp_path $run/tmp/fastcgi;
  proxy_temp_path $run/tmp/proxy;
  uwsgi_temp_path $run/tmp/uwsgi;
  scgi_temp_path $run/tmp/scgi;
  server {
    listen 127.0.0.1:$port;
    root $site;
    location / {
      include /etc/nginx/fastcgi_params;
      fastcgi_index default.aspx;
      fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
      fastcgi_param PATH_INFO "";
      fastcgi_pass 127.0.0.1:$fport;
    }
  }
}
CONF
nginx -p "$run" -c "$run/nginx.conf" 2>>"$run/nginx-error.log"
for i in $(seq 1 100); do
  (exec 3<>"/dev/tcp/127.0.0.1/$fport") 2>/dev/null && break
  sleep 0.2
done
echo "site on http://127.0.0.1:$port/ (logs in $run)"
