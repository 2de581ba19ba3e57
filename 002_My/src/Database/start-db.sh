#!/usr/bin/env bash
# Starts MariaDB on 127.0.0.1:3306 with a data folder of its own (ESTUDER_DB_DIR, default
# /tmp/estuder-db) and loads the program's schema (the *.sql files beside this script) into the
# database "estuder", reached by the user estuder/estuder (see the configuration file).
set -e
here="$(cd "$(dirname "$0")" && pwd)"
dir="${ESTUDER_DB_DIR:-/tmp/estuder-db}"
sock="$dir/mysqld.sock"
if ! mariadb-admin --socket="$sock" -uroot ping >/dev/null 2>&1; then
    if [ ! -d "$dir/data/mysql" ]; then
        mkdir -p "$dir/data"
        mariadb-install-db --user=root --datadir="$dir/data" --auth-root-authentication-method=normal >"$dir/install.log" 2>&1
    fi
    mariadbd --user=root --datadir="$dir/data" --socket="$sock" --bind-address=127.0.0.1 --port=3306 \
        --pid-file="$dir/mysqld.pid" --log-error="$dir/error.log" --skip-name-resolve >/dev/null 2>&1 &
    for i in $(seq 1 60); do
        mariadb-admin --socket="$sock" -uroot ping >/dev/null 2>&1 && break
        sleep 1
    done
fi
mariadb --socket="$sock" -uroot <<SQL
CREATE DATABASE IF NOT EXISTS estuder CHARACTER SET utf8mb4;
CREATE USER IF NOT EXISTS 'estuder'@'127.0.0.1' IDENTIFIED BY 'estuder';
CREATE USER IF NOT EXISTS 'estuder'@'localhost' IDENTIFIED BY 'estuder';
GRANT ALL ON estuder.* TO 'estuder'@'127.0.0.1';
GRANT ALL ON estuder.* TO 'estuder'@'localhost';
SQL
for f in "$here"/*.sql; do
    [ -e "$f" ] && mariadb --socket="$sock" -uroot estuder < "$f"
done
echo "MariaDB ready on 127.0.0.1:3306 (database estuder)"
