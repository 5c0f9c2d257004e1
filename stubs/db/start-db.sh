#!/usr/bin/env bash
# Stand-in for the point-of-sale program's SQL Server: starts MariaDB on 127.0.0.1 if it isn't
# running, creates the login that the program's connection string names, and loads the sample
# database (pw8.sql) afresh into PW8_EMP000_HOS<Ejercicio>, the year taken from stubs/poswin/POSWIN.INI.
set -euo pipefail
cd "$(dirname "$0")"
if ! mysqladmin ping --silent >/dev/null 2>&1; then
  mkdir -p /run/mysqld && chown mysql:mysql /run/mysqld
  [ -d /var/lib/mysql/mysql ] || mariadb-install-db --user=mysql >/dev/null
  (mysqld_safe --bind-address=127.0.0.1 >/dev/null 2>&1 &)
  for _ in $(seq 60); do mysqladmin ping --silent >/dev/null 2>&1 && break; sleep 1; done
fi
ejercicio=$(sed -n 's/^Ejercicio=\([0-9]*\).*/\1/p' ../poswin/POSWIN.INI)
base="PW8_EMP000_HOS$ejercicio"
mysql -u root <<SQL
CREATE USER IF NOT EXISTS 'sa'@'%' IDENTIFIED BY '<password>';
GRANT ALL ON *.* TO 'sa'@'%';
DROP DATABASE IF EXISTS \`$base\`;
CREATE DATABASE \`$base\` CHARACTER SET utf8mb4 COLLATE utf8mb4_general_ci;
SQL
mysql -u root --default-character-set=utf8mb4 "$base" < pw8.sql
echo "MariaDB: $base loaded"
