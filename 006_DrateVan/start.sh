#!/bin/bash
# Starts the MVC store at http://127.0.0.1:$DRATEVAN_PORT/ (default 8061): Mono's ASP.NET FastCGI
# server (mono-fastcgi-server4) behind nginx, both Debian packages. The site is src/ (built into
# src/bin by `dotnet build src/DrateVan.csproj`, which this script runs when src/bin lacks the
# store). `start.sh stop` stops the instance of that port.
# Settings: DRATEVAN_PORT (nginx), DRATEVAN_FCGI_PORT (default port+1000), DRATEVAN_RUN_DIR
# (pid, log and nginx files; default /tmp/dratevan-$DRATEVAN_PORT), DRATEVAN_SITE (another copy
# of the site folder, as the tests use).
set -euo pipefail
here="$(cd "$(dirname "$0")" && pwd)"
site="${DRATEVAN_SITE:-$here/src}"
port="${DRATEVAN_PORT:-8061}"
fcgi="${DRATEVAN_FCGI_PORT:-$((port + 1000))}"
run="${DRATEVAN_RUN_DIR:-/tmp/dratevan-$port}"

stop() {
  for name in nginx fcgi; do
    if [ -f "$run/$name.pid" ]; then
      pid="$(cat "$run/$name.pid")"
      kill "$pid" 2>/dev/null || true
      # waits until the port is let go, so that a restart can take it
      for _ in $(seq 1 100); do kill -0 "$pid" 2>/dev/null || break; sleep 0.1; done
      rm -f "$run/$name.pid"
    fi
  done
}

if [ "${1:-}" = "stop" ]; then
  stop
  exit 0
fi

for tool in nginx fastcgi-mono-server4 mono; do
  command -v "$tool" >/dev/null || { echo "start.sh: $tool is missing (apt-get install nginx mono-fastcgi-server4 mono-complete)" >&2; exit 1; }
done
if [ ! -f "$site/bin/DrateVan.dll" ]; then
  dotnet build "$site/DrateVan.csproj" -nologo -v q
fi

stop
mkdir -p "$run" "$site/Config"
cat > "$run/nginx.conf" <<CONF
$( [ "$(id -u)" = 0 ] && echo "user root;" )
worker_processes 1;
daemon off;
pid $run/nginx.pid;
error_log $run/nginx-error.log;
events { worker_connections 256; }
http {
  access_log $run/nginx-access.log;
  client_body_temp_path $run/body;
  fastcgi_temp_path $run/fastcgi;
  proxy_temp_path $run/proxy;
  uwsgi_temp_path $run/uwsgi;
  scgi_temp_path $run/scgi;
  client_max_body_size 20m;
  server {
    listen 127.0.0.1:$port;
    location / {
      root $site;
      fastcgi_pass 127.0.0.1:$fcgi;
      include /etc/nginx/fastcgi_params;
      fastcgi_param PATH_INFO "";
      fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
    }
  }
}
CONF

setsid fastcgi-mono-server4 /applications=/:"$site" /socket=tcp:127.0.0.1:"$fcgi" /printlog=True \
  > "$run/fcgi.log" 2>&1 < /dev/null &
echo $! > "$run/fcgi.pid"
setsid nginx -c "$run/nginx.conf" > "$run/nginx.log" 2>&1 < /dev/null &

for _ in $(seq 1 60); do
  if curl -sf -o /dev/null -m 60 "http://127.0.0.1:$port/"; then
    echo "The store answers at http://127.0.0.1:$port/"
    exit 0
  fi
  sleep 1
done
echo "start.sh: the store did not answer at http://127.0.0.1:$port/ (see $run)" >&2
exit 1
