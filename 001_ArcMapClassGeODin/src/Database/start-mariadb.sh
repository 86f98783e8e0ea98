#!/usr/bin/env bash
# Starts a MariaDB server for the geology database on this machine (127.0.0.1:3306, data in
# ${GEODIN_DB_DIR:-/tmp/geodin-mariadb}), loads geodin.sql afresh and lets the user
# ${GEODIN_DB_USER:-geodin} with password ${GEODIN_DB_PASSWORD:-geodin} read it. Run as root.
set -eu
dir=${GEODIN_DB_DIR:-/tmp/geodin-mariadb}
user=${GEODIN_DB_USER:-geodin}
password=${GEODIN_DB_PASSWORD:-geodin}
sql() { mariadb --no-defaults --socket="$dir/mysqld.sock" -uroot "$@"; }
if ! mariadb-admin --no-defaults --socket="$dir/mysqld.sock" ping >/dev/null 2>&1; then
    [ -d "$dir/mysql" ] || mariadb-install-db --no-defaults --user=root --datadir="$dir" \
        --auth-root-authentication-method=normal --skip-test-db >/dev/null
    mariadbd --no-defaults --user=root --datadir="$dir" --socket="$dir/mysqld.sock" \
        --bind-address=127.0.0.1 --port=3306 --character-set-server=utf8mb4 \
        --collation-server=utf8mb4_general_ci >"$dir.log" 2>&1 &
    for i in $(seq 30); do mariadb-admin --no-defaults --socket="$dir/mysqld.sock" ping >/dev/null 2>&1 && break; sleep 1; done
fi
sql -e "DROP DATABASE IF EXISTS geodin"
sql < "$(dirname "$0")/geodin.sql"
for host in localhost 127.0.0.1; do
    sql -e "CREATE USER IF NOT EXISTS '$user'@'$host' IDENTIFIED BY '$password'; GRANT ALL ON geodin.* TO '$user'@'$host';"
done
