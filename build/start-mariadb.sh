#!/usr/bin/env bash
# Starts a local MariaDB for the tests of the database tool (016 ImportPropertiesFromDB) and makes
# their database and user; the tests connect to 127.0.0.1:3306 with these names. Run as root.
set -euo pipefail

if ! command -v mysqld >/dev/null; then
  apt-get update
  DEBIAN_FRONTEND=noninteractive apt-get install -y mariadb-server
fi
if ! mysqladmin ping --silent 2>/dev/null; then
  service mariadb start || (mysqld_safe >/dev/null 2>&1 &)
  for _ in $(seq 30); do mysqladmin ping --silent 2>/dev/null && break; sleep 1; done
fi

mysql -u root <<'SQL'
CREATE DATABASE IF NOT EXISTS sybetia_test;
CREATE USER IF NOT EXISTS 'sybetia_test'@'localhost' IDENTIFIED BY 'sybetia_test';
CREATE USER IF NOT EXISTS 'sybetia_test'@'127.0.0.1' IDENTIFIED BY 'sybetia_test';
GRANT ALL ON sybetia_test.* TO 'sybetia_test'@'localhost';
GRANT ALL ON sybetia_test.* TO 'sybetia_test'@'127.0.0.1';
SQL
