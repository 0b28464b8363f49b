#!/usr/bin/env bash
# Installs (when missing) and starts MariaDB, the database behind stubs/OracleClient, with database
# and user sname on localhost and the tables of db/schema.sql. Safe to run twice.
set -euo pipefail
here=$(cd "$(dirname "$0")" && pwd)

if ! command -v mariadbd >/dev/null 2>&1; then
    apt-get update
    DEBIAN_FRONTEND=noninteractive apt-get install -y mariadb-server
fi

if ! mariadb-admin ping >/dev/null 2>&1; then
    mkdir -p /run/mysqld
    chown mysql:mysql /run/mysqld
    (mariadbd-safe >/dev/null 2>&1 &)
    for i in $(seq 1 60); do
        mariadb-admin ping >/dev/null 2>&1 && break
        sleep 1
    done
fi

mariadb <<'SQL'
CREATE DATABASE IF NOT EXISTS sname;
CREATE USER IF NOT EXISTS 'sname'@'localhost' IDENTIFIED BY 'sname';
GRANT ALL PRIVILEGES ON sname.* TO 'sname'@'localhost';
SQL

if [ -z "$(mariadb -N sname -e "SHOW TABLES LIKE 'SNAME'")" ]; then
    mariadb sname -e "SET sql_mode='ORACLE'; SOURCE $here/schema.sql;"
fi
