#!/usr/bin/env bash
# Starts the stand-in database server: MariaDB stands in for SQL Server / SQL Server Compact
# (reached through MySql.Data + EF6; see stubs/MySqlCompat). Idempotent; run as root.
# Starts mariadb if it is not running, waits (at most 60 s) until it answers, then makes sure
# the user omls/omls exists at 'localhost' and '127.0.0.1' with all privileges.
set -euo pipefail

if ! mariadb-admin ping --silent >/dev/null 2>&1; then
    service mariadb start
fi

for _ in $(seq 60); do
    mariadb-admin ping --silent >/dev/null 2>&1 && break
    sleep 1
done
mariadb-admin ping

mariadb <<'SQL'
CREATE USER IF NOT EXISTS 'omls'@'localhost' IDENTIFIED BY 'omls';
CREATE USER IF NOT EXISTS 'omls'@'127.0.0.1' IDENTIFIED BY 'omls';
GRANT ALL PRIVILEGES ON *.* TO 'omls'@'localhost';
GRANT ALL PRIVILEGES ON *.* TO 'omls'@'127.0.0.1';
FLUSH PRIVILEGES;
SQL
