#!/usr/bin/env bash
# Starts the site on 127.0.0.1: the SQL Server stand-in (stubs/SqlServer; schema and the given .sql
# files on a new database), fastcgi-mono-server4 and nginx, then prints the sign-in URL.
# Settings: SQL_PORT (as in src/web.config), FCGI_PORT, HTTP_PORT, RUN_DIR (database, logs, pids).
# `bash start.sh stop` stops them.
set -euo pipefail
top=$(cd "$(dirname "$0")" && pwd)
SQL_PORT=${SQL_PORT:-14330}; FCGI_PORT=${FCGI_PORT:-9000}; HTTP_PORT=${HTTP_PORT:-8080}
RUN_DIR=${RUN_DIR:-$top/.run}
mkdir -p "$RUN_DIR/nginx"
for name in sqlserver fastcgi nginx/nginx; do
  [ -f "$RUN_DIR/$name.pid" ] && kill "$(cat "$RUN_DIR/$name.pid")" 2>/dev/null || true
done
[ "${1:-}" = stop ] && exit 0
sleep 1
dotnet build -nologo -v q "$top/src/App.vbproj" >/dev/null
dotnet build -nologo -v q -o "$RUN_DIR/sqlserver" "$top/stubs/SqlServer/SqlServer.vbproj" >/dev/null
sqlfiles=()
for f in "$@"; do sqlfiles+=("$(cd "$(dirname "$f")" && pwd)/$(basename "$f")"); done
dotnet "$RUN_DIR/sqlserver/SqlServer.dll" "$SQL_PORT" "$RUN_DIR/travel.db" "$top/src/App_Data/schema.sql" "${sqlfiles[@]}" >"$RUN_DIR/sqlserver.log" 2>&1 &
echo $! >"$RUN_DIR/sqlserver.pid"
MONO_IOMAP=all fastcgi-mono-server4 --applications=/:"$top/src" --socket=tcp:127.0.0.1:"$FCGI_PORT" >"$RUN_DIR/fastcgi.log" 2>&1 &
echo $! >"$RUN_DIR/fastcgi.pid"
cat >"$RUN_DIR/nginx/nginx.conf" <<CONF
pid $RUN_DIR/nginx/nginx.pid;
error_log $RUN_DIR/nginx/error.log;
events {}
http {
  access_log off;
  client_body_temp_path $RUN_DIR/nginx; proxy_temp_path $RUN_DIR/nginx; fastcgi_temp_path $RUN_DIR/nginx;
  uwsgi_temp_path $RUN_DIR/nginx; scgi_temp_path $RUN_DIR/nginx;
  include /etc/nginx/mime.types;
  server {
    listen 127.0.0.1:$HTTP_PORT;
    location / {
      root $top/src;
      fastcgi_pass 127.0.0.1:$FCGI_PORT;
      include /etc/nginx/fastcgi_params;
      fastcgi_param PATH_INFO "";
      fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
    }
  }
}
CONF
nginx -p "$RUN_DIR/nginx" -c "$RUN_DIR/nginx/nginx.conf"
url="http://127.0.0.1:$HTTP_PORT/Admin/login.aspx"
for i in $(seq 1 120); do
  if grep -q listening "$RUN_DIR/sqlserver.log" && curl -sf -o /dev/null "$url"; then echo "$url"; exit 0; fi
  sleep 1
done
echo "the site did not start; see $RUN_DIR/*.log" >&2
exit 1
