#!/bin/bash
# Installs what the site needs, starts PostgreSQL, loads the database where it is missing (FRESH_DB=1 loads it afresh),
# builds, and starts the site (fastcgi-mono-server4 behind nginx) on 127.0.0.1:8080. Run as root.
set -e
cd "$(dirname "$0")"
ROOT=$PWD RUN=$PWD/run
mkdir -p "$RUN"
dpkg -s mono-devel mono-fastcgi-server4 nginx-light postgresql curl >/dev/null 2>&1 ||
  { apt-get update -q && DEBIAN_FRONTEND=noninteractive apt-get install -yq mono-devel mono-fastcgi-server4 nginx-light postgresql curl; }

read -r PGVER PGCLUSTER _ < <(pg_lsclusters -h | head -1)
pg_ctlcluster "$PGVER" "$PGCLUSTER" start 2>/dev/null || true
until su postgres -c "pg_isready -q"; do sleep 1; done
[ "$FRESH_DB" = 1 ] && su postgres -c "dropdb --force --if-exists pharmacystore"
if ! su postgres -c "psql -lqtA" | grep -q '^pharmacystore|'; then
  su postgres -c "psql -q -c 'drop role if exists pharmacy' -c \"create role pharmacy login password 'pharmacy'\" -c 'create database pharmacystore owner pharmacy'"
  PGPASSWORD=pharmacy psql -q -h 127.0.0.1 -U pharmacy -d pharmacystore -v ON_ERROR_STOP=1 -f src/Database.sql
fi

dotnet build src/App.vbproj -nologo -v q

for p in "$RUN"/*.pid; do kill "$(cat "$p" 2>/dev/null)" 2>/dev/null || true; rm -f "$p"; done
sleep 1
cat > "$RUN/nginx.conf" <<EOF
user root;
pid $RUN/nginx.pid;
error_log $RUN/nginx-error.log;
events {}
http {
  access_log off;
  client_body_temp_path $RUN/body; fastcgi_temp_path $RUN/fastcgi; proxy_temp_path $RUN/proxy; uwsgi_temp_path $RUN/uwsgi; scgi_temp_path $RUN/scgi;
  server {
    listen 127.0.0.1:8080;
    root $ROOT;
    location / {
      fastcgi_pass 127.0.0.1:9000;
      include /etc/nginx/fastcgi_params;
      fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
      fastcgi_param PATH_INFO "";
    }
  }
}
EOF
PATH="$ROOT/stubs:$PATH" setsid fastcgi-mono-server4 /applications=/:"$ROOT" /socket=tcp:127.0.0.1:9000 >"$RUN/fastcgi.log" 2>&1 < /dev/null &
echo $! > "$RUN/fastcgi.pid"
nginx -c "$RUN/nginx.conf"
for i in $(seq 120); do curl -sf -o /dev/null http://127.0.0.1:8080/stubs/Login.aspx && break; sleep 1; done
echo "Page: http://127.0.0.1:8080/src/POApprovalCancellation.aspx (sign-in: http://127.0.0.1:8080/stubs/Login.aspx)"
