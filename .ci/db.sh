#!/bin/bash
# Starts MariaDB (if it is not running), creates the warehouse database and its user, and loads the schema.
# Usage: bash .ci/db.sh [database-name]   (defaults: database telbebex, user telbebex / telbebex at 127.0.0.1)
set -e
HERE="$(cd "$(dirname "$0")/.." && pwd)"
DB="${1:-${TELBEBEX_DB_NAME:-telbebex}}"
# The code names tables in mixed case (Goods, [System]); the schema's names are lower case.
CNF=/etc/mysql/mariadb.conf.d/99-telbebex.cnf
if [ ! -f "$CNF" ]; then
  printf '[mysqld]\nlower_case_table_names=1\n' > "$CNF"
  mysqladmin shutdown 2>/dev/null || service mariadb stop >/dev/null 2>&1 || true
  sleep 1
fi
if ! mysqladmin ping --silent 2>/dev/null; then
  (service mariadb start || service mysql start) >/dev/null 2>&1 || { mkdir -p /run/mysqld; chown mysql:mysql /run/mysqld 2>/dev/null || true; (mysqld_safe >/dev/null 2>&1 &); }
  for i in $(seq 1 60); do mysqladmin ping --silent 2>/dev/null && break; sleep 1; done
fi
# In CI every run starts from an empty database (a machine may keep the data of earlier runs).
if [ "${CI:-}" = "true" ]; then mysql -uroot -e "DROP DATABASE IF EXISTS \`$DB\`; DROP DATABASE IF EXISTS \`${DB}2\`"; fi
mysql -uroot <<SQL
CREATE DATABASE IF NOT EXISTS \`$DB\` CHARACTER SET utf8mb4;
CREATE USER IF NOT EXISTS 'telbebex'@'localhost' IDENTIFIED BY 'telbebex';
CREATE USER IF NOT EXISTS 'telbebex'@'127.0.0.1' IDENTIFIED BY 'telbebex';
GRANT ALL PRIVILEGES ON *.* TO 'telbebex'@'localhost';
GRANT ALL PRIVILEGES ON *.* TO 'telbebex'@'127.0.0.1';
FLUSH PRIVILEGES;
SQL
mysql -uroot "$DB" < "$HERE/010_TelbebexCommon/src/Data/warehouse.sql"
echo "database $DB ready"
