#!/usr/bin/env bash
# Installs MariaDB when it is missing, starts it on this machine when it is not running,
# recreates the database CBBZ and the user of the default connection, and loads schema.sql.
set -euo pipefail
cd "$(dirname "$0")"
sudo=""; [ "$(id -u)" -eq 0 ] || sudo=sudo
if ! command -v mariadb-admin >/dev/null || ! [ -x /usr/sbin/mariadbd ]; then
  $sudo apt-get update -qq
  DEBIAN_FRONTEND=noninteractive $sudo apt-get install -y -qq mariadb-server >/dev/null
fi
if ! $sudo mariadb-admin ping --silent >/dev/null 2>&1; then
  $sudo service mariadb start >/dev/null
  for _ in $(seq 60); do $sudo mariadb-admin ping --silent >/dev/null 2>&1 && break; sleep 1; done
fi
$sudo mariadb <<'SQL'
DROP DATABASE IF EXISTS CBBZ;
CREATE DATABASE CBBZ CHARACTER SET utf8mb4;
CREATE USER IF NOT EXISTS 'cbbz'@'localhost' IDENTIFIED BY 'cbbz';
GRANT ALL ON CBBZ.* TO 'cbbz'@'localhost';
GRANT ALL ON PA_CB010E40.* TO 'cbbz'@'localhost';
SQL
$sudo mariadb --default-character-set=utf8mb4 CBBZ < schema.sql
echo "MariaDB is ready: database CBBZ, user cbbz"
