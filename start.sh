#!/usr/bin/env bash
# Starts the delivery order page: MariaDB with the database, its user and its schema, the build,
# and fastcgi-mono-server4 behind nginx on 127.0.0.1. Run it again to restart the page.
set -euo pipefail
cd "$(dirname "$0")"
mkdir -p .run
url=http://127.0.0.1:8080/deliveryorderexporttoexcel.aspx

service mariadb status >/dev/null 2>&1 || service mariadb start
mariadb -e "CREATE DATABASE IF NOT EXISTS inventory;
  CREATE USER IF NOT EXISTS 'inventory'@'localhost' IDENTIFIED BY 'inventory';
  GRANT ALL ON inventory.* TO 'inventory'@'localhost';"
mariadb inventory < src/App_Data/schema.sql

dotnet build src/App.vbproj

if [ -f .run/fastcgi.pid ]; then kill "$(cat .run/fastcgi.pid)" 2>/dev/null || true; fi
if [ -f .run/nginx.pid ]; then nginx -p "$PWD/" -c "$PWD/nginx.conf" -s stop 2>/dev/null || true; fi
sleep 1
setsid fastcgi-mono-server4 /applications=/:"$PWD/src" /socket=tcp:127.0.0.1:9000 >.run/fastcgi.log 2>&1 &
echo $! >.run/fastcgi.pid
nginx -p "$PWD/" -c "$PWD/nginx.conf"

# The first request compiles the page, so wait until it answers.
for i in $(seq 60); do
  curl -sf -o /dev/null "$url" && break
  sleep 2
done
echo "The page is served at $url"
