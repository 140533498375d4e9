#!/usr/bin/env bash
# Stand-in for the host's database server: starts MariaDB (Debian's mariadb-server) with its own
# data folder, on 127.0.0.1 only, set as the host's server is, and loads labtech.sql into the
# database labtech when there is none. Run it again and it only checks that the server answers.
set -euo pipefail
here=$(cd "$(dirname "$0")" && pwd)
data=${LABTECH_DB_DIR:-$here/../.data/mariadb}
port=${LABTECH_DB_PORT:-3306}
sock=$data/mysqld.sock
mkdir -p "$data"
data=$(cd "$data" && pwd)
client() { mariadb --no-defaults --socket="$sock" -uroot "$@"; }
if [ ! -d "$data/mysql" ]; then
  mariadb-install-db --no-defaults --datadir="$data" --user=root >"$data/install.log" 2>&1
fi
if ! client -e 'SELECT 1' >/dev/null 2>&1; then
  mariadbd --no-defaults --datadir="$data" --socket="$sock" --pid-file="$data/mysqld.pid" \
    --log-error="$data/error.log" --user=root --bind-address=127.0.0.1 --port="$port" \
    --lower-case-table-names=1 --sql-mode=NO_ENGINE_SUBSTITUTION >/dev/null 2>&1 &
  for _ in $(seq 1 60); do client -e 'SELECT 1' >/dev/null 2>&1 && break; sleep 1; done
  client -e 'SELECT 1' >/dev/null || { cat "$data/error.log" >&2; exit 1; }
fi
client -e "CREATE USER IF NOT EXISTS 'labtech'@'127.0.0.1' IDENTIFIED BY 'labtech'; GRANT ALL ON *.* TO 'labtech'@'127.0.0.1';"
if ! client -e 'USE labtech' 2>/dev/null; then
  client -e 'CREATE DATABASE labtech'
  client labtech <"$here/labtech.sql"
fi
echo "MariaDB on 127.0.0.1:$port, database labtech"
