#!/bin/bash
# Starts the web store (009_DomainModel) against the warehouse database in MariaDB:
#   bash 009_DomainModel/run.sh          start (MariaDB + schema, build, config, SMTP and courier stand-ins, host)
#   bash 009_DomainModel/run.sh stop     stop what it started
# The store is then at http://127.0.0.1:${STORE_PORT:-8090}/ : Default.aspx installs it (creates the
# Store* tables) and leads to /Store/Default.aspx; the administration is /Store/Admin/.
# The host is mono-fastcgi-server4 behind nginx (Debian packages), both bound to 127.0.0.1.
# The database comes from TELBEBEX_DB_HOST/_USER/_PASSWORD/_NAME (defaults 127.0.0.1, telbebex,
# telbebex, telbebex); mails go to an SMTP stand-in at 127.0.0.1:${STORE_SMTP_PORT:-2525} that prints them
# into $RUN/smtp.log (the store's SMTP setting is pointed at it while unset or at 127.0.0.1); the delivery
# price calculator asks the courier's stand-in (stubs/SpeedyCalculator) at 127.0.0.1:8092, as Web.config says.
set -e
HERE="$(cd "$(dirname "$0")" && pwd)"
ROOT="$(cd "$HERE/.." && pwd)"
SITE="$HERE/src"
RUN="${STORE_RUN_DIR:-/tmp/telbebex-store}"
PORT="${STORE_PORT:-8090}"
FCGI_PORT="${STORE_FASTCGI_PORT:-9090}"
SMTP_PORT="${STORE_SMTP_PORT:-2525}"

stop() {
  for name in nginx fastcgi smtp speedy; do
    if [ -f "$RUN/$name.pid" ]; then
      pid="$(cat "$RUN/$name.pid")"
      kill "$pid" 2>/dev/null || true
      # waits until the process has ended and let go of its port, so that a start right after takes it
      for _ in $(seq 1 100); do kill -0 "$pid" 2>/dev/null || break; sleep 0.1; done
      rm -f "$RUN/$name.pid"
    fi
  done
}

if [ "$1" = "stop" ]; then
  stop
  exit 0
fi
stop
mkdir -p "$RUN/logs"

# The host's packages (Debian): installed once.
if ! command -v fastcgi-mono-server4 >/dev/null || ! command -v nginx >/dev/null; then
  apt-get update -qq >/dev/null
  DEBIAN_FRONTEND=noninteractive apt-get install -y -qq mono-fastcgi-server4 nginx >/dev/null
fi

bash "$ROOT/.ci/db.sh" "${TELBEBEX_DB_NAME:-telbebex}" >/dev/null
[ -n "$STORE_SKIP_BUILD" ] || dotnet build "$SITE/App.vbproj" -nologo -v q

# The site's own folders and the settings file that names the database (what the install page
# would take as an upload). serv.lpk is the licence file that Global.asax reads at start; no key
# is written into it.
mkdir -p "$SITE/Config" "$SITE/Store/images/pageImages" "$SITE/Store/images/banners"
touch "$SITE/Config/serv.lpk"
cat > "$SITE/Config/App.config" <<CONFIG
<?xml version="1.0" encoding="utf-8"?>
<configuration>
  <appSettings>
    <add key="DatabaseType" value="MySQL" />
    <add key="ServerName" value="${TELBEBEX_DB_HOST:-127.0.0.1}" />
    <add key="UserName" value="${TELBEBEX_DB_USER:-telbebex}" />
    <add key="UserPassword" value="${TELBEBEX_DB_PASSWORD:-telbebex}" />
    <add key="DatabaseName" value="${TELBEBEX_DB_NAME:-telbebex}" />
  </appSettings>
</configuration>
CONFIG

# SMTP stand-in: prints every mail it receives.
nohup python3 -u -m smtpd -n -c DebuggingServer "127.0.0.1:$SMTP_PORT" > "$RUN/smtp.log" 2>&1 &
echo $! > "$RUN/smtp.pid"

# The courier's price calculator stand-in: settlements, services and prices (port as in Web.config).
nohup python3 -u "$ROOT/stubs/SpeedyCalculator/speedy_calculator.py" --port 8092 > "$RUN/logs/speedy.log" 2>&1 &
echo $! > "$RUN/speedy.pid"

nohup fastcgi-mono-server4 --applications="/:$SITE" --socket="tcp:127.0.0.1:$FCGI_PORT" \
  > "$RUN/logs/fastcgi.log" 2>&1 &
echo $! > "$RUN/fastcgi.pid"

cat > "$RUN/nginx.conf" <<NGINX
daemon off;
pid $RUN/nginx.run.pid;
error_log $RUN/logs/error.log;
events { worker_connections 256; }
http {
  access_log $RUN/logs/access.log;
  client_max_body_size 8m;
  client_body_temp_path $RUN/body;
  fastcgi_temp_path $RUN/fastcgi;
  proxy_temp_path $RUN/proxy;
  uwsgi_temp_path $RUN/uwsgi;
  scgi_temp_path $RUN/scgi;
  server {
    listen 127.0.0.1:$PORT;
    root $SITE;
    location / {
      include /etc/nginx/fastcgi_params;
      fastcgi_param PATH_INFO "";
      fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
      fastcgi_read_timeout 300;
      fastcgi_pass 127.0.0.1:$FCGI_PORT;
    }
  }
}
NGINX
nohup nginx -c "$RUN/nginx.conf" -p "$RUN" > "$RUN/logs/nginx.out" 2>&1 &
echo $! > "$RUN/nginx.pid"

# The first request compiles the markup; wait for it.
for i in $(seq 1 120); do
  if curl -sf -o /dev/null -m 60 "http://127.0.0.1:$PORT/GetRequestUrl.aspx"; then
    # Mails go to the SMTP stand-in: the install page makes the store's tables, then an unset
    # SMTP setting of the store (its admin's Config page), or one at this machine, is pointed at
    # the stand-in, before any store page reads the settings.
    curl -s -o /dev/null -m 300 "http://127.0.0.1:$PORT/Default.aspx" || true
    mysql -h"${TELBEBEX_DB_HOST:-127.0.0.1}" -u"${TELBEBEX_DB_USER:-telbebex}" -p"${TELBEBEX_DB_PASSWORD:-telbebex}" \
      "${TELBEBEX_DB_NAME:-telbebex}" -e "
      UPDATE StoreConfigurations SET SmtpHost = '127.0.0.1:$SMTP_PORT' WHERE TRIM(SmtpHost) = '' OR SmtpHost LIKE '127.0.0.1:%';
      UPDATE StoreConfigurations SET smtpSender = 'store@localhost' WHERE TRIM(smtpSender) = '';
      UPDATE StoreConfigurations SET mailsList = 'orders@localhost' WHERE TRIM(mailsList) = '';" 2>/dev/null || true
    echo "store ready at http://127.0.0.1:$PORT/ (install: /Default.aspx, administration: /Store/Admin/)"
    exit 0
  fi
  sleep 1
done
echo "the store did not answer; see $RUN/logs" >&2
exit 1
