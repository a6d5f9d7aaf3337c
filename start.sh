#!/usr/bin/env bash
# Builds the site and serves it on http://127.0.0.1:8088/ : MariaDB on 127.0.0.1:3307 with its data in .run/,
# fastcgi-mono-server4 on 127.0.0.1:9088 behind nginx. The database is made anew from src/App_Data/schema.sql,
# then each SQL file named on the command line is loaded. `bash start.sh stop` stops what it started.
set -euo pipefail
cd "$(dirname "$0")"
ROOT=$PWD
RUN=$ROOT/.run

stop() {
    for name in nginx mono mariadb; do
        if [ -f "$RUN/$name.pid" ]; then
            pid=$(cat "$RUN/$name.pid")
            kill "$pid" 2>/dev/null || true
            while kill -0 "$pid" 2>/dev/null; do sleep 0.2; done
            rm -f "$RUN/$name.pid"
        fi
    done
}
stop
[ "${1:-}" = stop ] && exit 0

missing=""
for pkg in mono-fastcgi-server4 mono-mcs nginx-light mariadb-server curl; do
    dpkg -s "$pkg" >/dev/null 2>&1 || missing="$missing $pkg"
done
if [ -n "$missing" ]; then
    apt-get update
    DEBIAN_FRONTEND=noninteractive apt-get install -y $missing
fi

dotnet build src/App.vbproj -nologo -v quiet

mkdir -p "$RUN"
if [ ! -d "$RUN/db/mysql" ]; then
    mariadb-install-db --no-defaults --datadir="$RUN/db" --user=root --auth-root-authentication-method=socket >"$RUN/mariadb-install.log"
fi
setsid mariadbd --no-defaults --datadir="$RUN/db" --socket="$RUN/mysqld.sock" --bind-address=127.0.0.1 --port=3307 \
    --user=root --pid-file="$RUN/mariadb.pid" --log-error="$RUN/mariadb.log" >/dev/null 2>&1 &
for _ in $(seq 60); do
    [ -S "$RUN/mysqld.sock" ] && mariadb --socket="$RUN/mysqld.sock" -e "SELECT 1" >/dev/null 2>&1 && break
    sleep 1
done
mariadb --socket="$RUN/mysqld.sock" <<SQL
DROP DATABASE IF EXISTS inventory;
CREATE DATABASE inventory CHARACTER SET utf8mb4;
CREATE USER IF NOT EXISTS 'inventory'@'127.0.0.1' IDENTIFIED BY 'inventory';
GRANT ALL ON inventory.* TO 'inventory'@'127.0.0.1';
SQL
for file in src/App_Data/schema.sql "$@"; do
    mariadb --socket="$RUN/mysqld.sock" --default-character-set=utf8mb4 inventory <"$file"
done

MONO_IOMAP=all setsid fastcgi-mono-server4 /applications=/:"$ROOT/src/" /socket=tcp:127.0.0.1:9088 >"$RUN/mono.log" 2>&1 &
echo $! >"$RUN/mono.pid"

cat >"$RUN/nginx.conf" <<CONF
pid $RUN/nginx.pid;
error_log $RUN/nginx.log;
events {}
http {
    access_log off;
    server {
        listen 127.0.0.1:8088;
        root $ROOT/src;
        location / {
            fastcgi_pass 127.0.0.1:9088;
            include /etc/nginx/fastcgi_params;
            fastcgi_param PATH_INFO "";
            fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
        }
    }
}
CONF
nginx -c "$RUN/nginx.conf"

URL="http://127.0.0.1:8088/default.aspx?LangID=1&StaffID=1&StaffRoleID=1&InvenID=1"
for _ in $(seq 120); do
    curl -s -o /dev/null "http://127.0.0.1:8088/login.aspx" && break
    sleep 1
done
echo "Serving $URL (sign in as staff / staff)"
