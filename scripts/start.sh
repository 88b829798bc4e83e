#!/usr/bin/env bash
# Starts the back office here: installs what is missing, starts MariaDB with a new database from db/,
# builds src/App.vbproj and serves src/ through Mono's FastCGI server behind nginx on 127.0.0.1:8080.
# `scripts/start.sh stop` ends what it started.
set -euo pipefail
top=$(cd "$(dirname "$0")/.." && pwd)
run=$top/.run
mkdir -p "$run"

stop() {
  for name in nginx fastcgi mariadb; do
    if [ -f "$run/$name.pid" ]; then
      pid=$(cat "$run/$name.pid")
      kill "$pid" 2>/dev/null || true
      while kill -0 "$pid" 2>/dev/null; do sleep 0.2; done
      rm -f "$run/$name.pid"
    fi
  done
}
if [ "${1:-}" = stop ]; then stop; exit 0; fi
stop

packages="mono-fastcgi-server4 nginx-light mariadb-server curl"
missing=$(for p in $packages; do dpkg -s "$p" >/dev/null 2>&1 || echo "$p"; done)
if [ -n "$missing" ]; then
  apt-get update -q
  DEBIAN_FRONTEND=noninteractive apt-get install -y -q --no-install-recommends $missing
fi

# MariaDB, with a new database loaded from db/
mkdir -p /run/mysqld && chown mysql:mysql /run/mysqld
/usr/sbin/mariadbd --user=mysql --bind-address=127.0.0.1 --port=3306 --socket=/run/mysqld/mysqld.sock >"$run/mariadb.log" 2>&1 &
echo $! >"$run/mariadb.pid"
for _ in $(seq 60); do mariadb -e "SELECT 1" >/dev/null 2>&1 && break; sleep 0.5; done
mariadb <<SQL
DROP DATABASE IF EXISTS inventory;
CREATE DATABASE inventory CHARACTER SET utf8mb4;
CREATE USER IF NOT EXISTS 'inventory'@'127.0.0.1' IDENTIFIED BY 'inventory';
CREATE USER IF NOT EXISTS 'inventory'@'localhost' IDENTIFIED BY 'inventory';
GRANT ALL ON inventory.* TO 'inventory'@'127.0.0.1';
GRANT ALL ON inventory.* TO 'inventory'@'localhost';
SQL
mariadb inventory <"$top/db/schema.sql"
mariadb inventory <"$top/db/sample.sql"

dotnet build "$top/src/App.vbproj" -nologo -v q

# The web host: ASP.NET compiles the VB pages with stubs/vbnc
(cd "$top/src" && PATH="$top/stubs:$PATH" MONO_IOMAP=all exec fastcgi-mono-server4 /applications=/:"$top/src" \
  /socket=tcp:127.0.0.1:9000 >"$run/fastcgi.log" 2>&1) &
echo $! >"$run/fastcgi.pid"
sed -e "s|@SRC@|$top/src|g" -e "s|@RUN@|$run|g" "$top/scripts/nginx.conf" >"$run/nginx.conf"
nginx -c "$run/nginx.conf"
for _ in $(seq 120); do curl -sf -o /dev/null http://127.0.0.1:8080/signin.axd && break; sleep 0.5; done
echo "Sign in at http://127.0.0.1:8080/signin.axd"
