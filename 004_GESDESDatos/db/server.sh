#!/usr/bin/env bash
# `server.sh start` installs MariaDB when missing, starts a server on 127.0.0.1:3316 with a fresh
# data folder, and loads gesdes.sql into the database gesdes (user gesdes, password gesdes);
# `server.sh stop` stops it. The given SQL mixes the case of table names, hence
# lower_case_table_names=1.
set -euo pipefail
here=$(cd "$(dirname "$0")" && pwd)
dir=${GESDES_DB_DIR:-/tmp/gesdes-db}
sql() { mariadb --socket="$dir/socket" -uroot "$@"; }
case "${1:-}" in
start)
  if ! command -v mariadbd >/dev/null; then
    apt-get update -q && DEBIAN_FRONTEND=noninteractive apt-get install -y -q mariadb-server
  fi
  rm -rf "$dir" && mkdir -p "$dir"
  mariadb-install-db --user=root --datadir="$dir/data" --lower-case-table-names=1 >"$dir/log" 2>&1
  mariadbd --user=root --datadir="$dir/data" --socket="$dir/socket" --pid-file="$dir/pid" \
    --bind-address=127.0.0.1 --port=3316 --lower-case-table-names=1 >>"$dir/log" 2>&1 &
  for _ in $(seq 60); do sql -e "SELECT 1" >/dev/null 2>&1 && break; sleep 1; done
  sql -e "CREATE DATABASE gesdes; CREATE USER gesdes@'127.0.0.1' IDENTIFIED BY 'gesdes';
          GRANT ALL ON gesdes.* TO gesdes@'127.0.0.1';"
  sql gesdes <"$here/gesdes.sql"
  ;;
stop)
  if [ -f "$dir/pid" ]; then
    kill "$(cat "$dir/pid")"
    while [ -f "$dir/pid" ]; do sleep 1; done
  fi
  ;;
*)
  echo "usage: $0 start|stop" >&2
  exit 2
  ;;
esac
