#!/bin/bash
# Starts BRINOVAN: the database (scripts/db.sh: own PostgreSQL cluster, database kokuho recreated
# from db/schema.sql + db/seed.sql; BRINOVAN_KEEP_DB=1 keeps the data of the last run), the ODBC
# DSNs (config/odbc.ini through ODBCINI), the folders of Web.config's appSettings, Mono's FastCGI
# server with /BRINOVAN (src/) and /KLKYO (stubs/KLKYO, the sign-in stand-in) and nginx in front,
# then waits until the sign-in page answers and prints its URL. scripts/stop.sh ends it all.
# Environment: BRINOVAN_RUN (run dir, default <repo>/run), BRINOVAN_HTTP_PORT (8080),
# BRINOVAN_FCGI_PORT (9000), BRINOVAN_PGPORT (5432).
set -euo pipefail
ROOT="$(cd "$(dirname "${BASH_SOURCE[0]}")/.." && pwd)"
RUN="${BRINOVAN_RUN:-$ROOT/run}"
HTTP_PORT="${BRINOVAN_HTTP_PORT:-8080}"
FCGI_PORT="${BRINOVAN_FCGI_PORT:-9000}"
PGPORT="${BRINOVAN_PGPORT:-5432}"
export BRINOVAN_RUN="$RUN" BRINOVAN_PGPORT="$PGPORT"
mkdir -p "$RUN"

# a previous run's web servers go first (the database is handled by db.sh)
"$ROOT/scripts/stop.sh" --web-only

# database
if [ "${BRINOVAN_KEEP_DB:-0}" = 1 ]; then "$ROOT/scripts/db.sh" start; else "$ROOT/scripts/db.sh"; fi

# ODBC: the project's DSNs, with this run's database port
sed "s/^Port *=.*/Port        = $PGPORT/" "$ROOT/config/odbc.ini" > "$RUN/odbc.ini"
export ODBCINI="$RUN/odbc.ini"

# folders of Web.config's appSettings, their absolute paths in src/AppSettings.local.config
# (the program's folders stay in <repo>/run whatever BRINOVAN_RUN is: one src/ serves every run)
DATA="$ROOT/run"
mkdir -p "$DATA/work" "$DATA/log" "$DATA/pdf"
cat > "$ROOT/src/AppSettings.local.config" <<XML
<?xml version="1.0" encoding="utf-8"?>
<!-- written by scripts/start.sh: absolute paths of the run folders (see Web.config) -->
<appSettings>
  <add key="WorkPath" value="$DATA/work" />
  <add key="LogPath" value="$DATA/log" />
  <add key="PdfPath" value="$DATA/pdf" />
  <add key="PdfUrl" value="/BRINOVAN/pdf" />
</appSettings>
XML

[ -f "$ROOT/src/bin/BRINOVAN.dll" ] || echo "start.sh: note: src/bin/BRINOVAN.dll is missing; build the program first (BRINOVAN pages will fail)" >&2

# environment of the web server: vbnc stand-in first on PATH, Japanese-friendly locale
export PATH="$ROOT/stubs:$PATH:/usr/sbin"   # nginx is in /usr/sbin, not on a plain user's PATH
export MONO_IOMAP=all
if locale -a 2>/dev/null | grep -qix 'ja_JP.utf8'; then export LANG=ja_JP.UTF-8; else export LANG=C.UTF-8; fi
unset LC_ALL || true

cd "$RUN"
setsid fastcgi-mono-server4 "/applications=/BRINOVAN:$ROOT/src,/KLKYO:$ROOT/stubs/KLKYO" \
    "/socket=tcp:127.0.0.1:$FCGI_PORT" > "$RUN/fastcgi.log" 2>&1 < /dev/null &
echo $! > "$RUN/fastcgi.pid"

mkdir -p "$RUN/nginx-tmp"
cat > "$RUN/nginx.conf" <<CONF
# written by scripts/start.sh
worker_processes 1;
pid $RUN/nginx.pid;
error_log $RUN/nginx-error.log;
events { worker_connections 256; }
http {
    include /etc/nginx/mime.types;
    access_log $RUN/nginx-access.log;
    client_body_temp_path $RUN/nginx-tmp/body;
    fastcgi_temp_path $RUN/nginx-tmp/fastcgi;
    proxy_temp_path $RUN/nginx-tmp/proxy;
    uwsgi_temp_path $RUN/nginx-tmp/uwsgi;
    scgi_temp_path $RUN/nginx-tmp/scgi;
    client_max_body_size 50m;
    server {
        listen 127.0.0.1:$HTTP_PORT;
        root $ROOT/src;
        # PDFs the prints write into PdfPath, served at PdfUrl
        location /BRINOVAN/pdf/ { alias $DATA/pdf/; }
        location / {
            fastcgi_pass 127.0.0.1:$FCGI_PORT;
            include /etc/nginx/fastcgi_params;
            fastcgi_param PATH_INFO "";
            fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
            fastcgi_read_timeout 600s;
        }
    }
}
CONF
nginx -c "$RUN/nginx.conf" -e "$RUN/nginx-error.log"

# wait until the sign-in page answers (the first request compiles it)
URL="http://127.0.0.1:$HTTP_PORT/KLKYO/login.aspx"
for i in $(seq 1 120); do
    code="$(curl -s -o /dev/null -w '%{http_code}' "$URL" || true)"
    [ "$code" = 200 ] && break
    if ! kill -0 "$(cat "$RUN/fastcgi.pid")" 2>/dev/null; then
        echo "start.sh: fastcgi-mono-server4 ended; see $RUN/fastcgi.log" >&2; tail -20 "$RUN/fastcgi.log" >&2; exit 1
    fi
    sleep 1
done
if [ "$code" != 200 ]; then echo "start.sh: $URL answers $code; see $RUN/fastcgi.log" >&2; exit 1; fi
echo "BRINOVAN is running (logs in $RUN). Sign in: $URL"
