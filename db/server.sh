#!/usr/bin/env bash
# A throwaway MariaDB on 127.0.0.1 with db/schema.sql loaded, for the tests and the example.
#   bash db/server.sh start   installs mariadb-server when missing, starts a server on a fresh
#                             data folder, loads the schema and leaves it running
#   bash db/server.sh stop    stops it and removes its data folder
#   bash db/server.sh test    start, dotnet test, stop
# AWTRUCK_DB_PORT (3307) and AWTRUCK_DB_DIR (/tmp/awtruck-mariadb) choose the port and folder;
# the tests and the example reach the server through the connection string in AWTRUCK_DB.
set -euo pipefail
export PATH="$PATH:/usr/sbin"
root=$(cd "$(dirname "$0")/.." && pwd)
port=${AWTRUCK_DB_PORT:-3307}
dir=${AWTRUCK_DB_DIR:-/tmp/awtruck-mariadb}
export AWTRUCK_DB=${AWTRUCK_DB:-"Server=127.0.0.1;Port=$port;Database=awtruck;User ID=awtruck;Password=awtruck"}

start() {
  if ! command -v mariadbd >/dev/null; then
    apt-get update -qq
    DEBIAN_FRONTEND=noninteractive apt-get install -y -qq mariadb-server >/dev/null
  fi
  stop
  mkdir -p "$dir"
  mariadb-install-db --user=root --datadir="$dir/data" --auth-root-authentication-method=normal >"$dir/install.log" 2>&1
  mariadbd --user=root --datadir="$dir/data" --socket="$dir/sock" --port="$port" \
    --bind-address=127.0.0.1 --skip-name-resolve --pid-file="$dir/pid" >"$dir/server.log" 2>&1 &
  for _ in $(seq 60); do
    mariadb-admin --socket="$dir/sock" -uroot ping >/dev/null 2>&1 && break
    sleep 1
  done
  mariadb --socket="$dir/sock" -uroot <<SQL
CREATE DATABASE awtruck DEFAULT CHARACTER SET utf8mb4;
CREATE USER 'awtruck'@'127.0.0.1' IDENTIFIED BY 'awtruck';
GRANT ALL ON awtruck.* TO 'awtruck'@'127.0.0.1';
SQL
  mariadb --socket="$dir/sock" -uroot awtruck <"$root/db/schema.sql"
  echo "MariaDB is running on 127.0.0.1:$port: AWTRUCK_DB='$AWTRUCK_DB'"
}

stop() {
  if [ -f "$dir/pid" ]; then
    mariadb-admin --socket="$dir/sock" -uroot shutdown >/dev/null 2>&1 || kill "$(cat "$dir/pid")" 2>/dev/null || true
    while [ -f "$dir/pid" ] && kill -0 "$(cat "$dir/pid")" 2>/dev/null; do sleep 1; done
  fi
  rm -rf "$dir"
}

case "${1:-}" in
  start) start ;;
  stop) stop ;;
  test) start; trap stop EXIT; dotnet test "$root/FennozaAWTruck.slnx" ;;
  *) echo "usage: bash db/server.sh start|stop|test" >&2; exit 2 ;;
esac
