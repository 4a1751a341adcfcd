#!/usr/bin/env bash
# Starts MariaDB if it isn't running, creates the database pos and its user pos, and loads the schema.
set -euo pipefail
cd "$(dirname "$0")"
if ! mysqladmin ping --silent >/dev/null 2>&1; then
    service mariadb start >/dev/null
fi
mysql -u root <<'SQL'
CREATE DATABASE IF NOT EXISTS pos;
CREATE USER IF NOT EXISTS 'pos'@'localhost' IDENTIFIED BY 'pos';
GRANT ALL ON pos.* TO 'pos'@'localhost';
SQL
mysql -u root pos < src/schema.sql
