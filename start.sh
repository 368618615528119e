#!/usr/bin/env bash
# Starts the site: installs what is missing, starts MariaDB, loads the database when it is missing,
# builds, and serves src/ on http://127.0.0.1:8080 through fastcgi-mono-server4 and nginx.
set -euo pipefail
cd "$(dirname "$0")"
root=$PWD
run=$root/run
mkdir -p "$run"

if ! command -v mono >/dev/null || ! command -v fastcgi-mono-server4 >/dev/null || ! command -v nginx >/dev/null || ! command -v mariadbd >/dev/null; then
  apt-get update -qq
  DEBIAN_FRONTEND=noninteractive apt-get install -y -qq mono-complete mono-fastcgi-server4 nginx-light mariadb-server >/dev/null
fi

mysqladmin -uroot status >/dev/null 2>&1 || service mariadb start >/dev/null
if ! mysql -uroot -e 'USE posinventory' 2>/dev/null; then
  mysql -uroot -e "CREATE DATABASE posinventory CHARACTER SET utf8;
    CREATE USER IF NOT EXISTS 'posweb'@'127.0.0.1' IDENTIFIED BY 'posweb';
    GRANT ALL ON posinventory.* TO 'posweb'@'127.0.0.1';"
  cat db/schema.sql db/sample.sql | mysql -uroot --default-character-set=utf8 posinventory
fi

dotnet build src/App.vbproj -nologo -v q

for pid in "$run"/*.pid; do
  [ -f "$pid" ] && kill "$(cat "$pid")" 2>/dev/null || true
  rm -f "$pid"
done
sleep 1
MONO_IOMAP=all setsid fastcgi-mono-server4 /applications=/:"$root/src" /socket=tcp:127.0.0.1:9000 \
  >"$run/fastcgi.log" 2>&1 </dev/null & echo $! >"$run/fastcgi.pid"
cat >"$run/nginx.conf" <<NGINX
daemon off;
pid $run/nginx.pidfile;
error_log $run/nginx-error.log;
events {}
http {
  access_log off;
  client_body_temp_path $run/body;
  fastcgi_temp_path $run/fastcgi;
  proxy_temp_path $run/proxy;
  uwsgi_temp_path $run/uwsgi;
  scgi_temp_path $run/scgi;
  server {
    listen 127.0.0.1:8080;
    root $root/src;
    location / {
      fastcgi_pass 127.0.0.1:9000;
      include /etc/nginx/fastcgi_params;
      fastcgi_param PATH_INFO "";
      fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
    }
  }
}
NGINX
setsid nginx -c "$run/nginx.conf" >"$run/nginx.log" 2>&1 </dev/null & echo $! >"$run/nginx.pid"

for i in $(seq 1 60); do
  curl -sf -o /dev/null http://127.0.0.1:8080/login.aspx && break
  sleep 2
done
echo "The site is at http://127.0.0.1:8080/login.aspx"
