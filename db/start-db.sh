#!/usr/bin/env bash
# Arranca (si no lo esta ya) una MariaDB local para MDIFra en 127.0.0.1:$MDIFRA_DB_PORT (3306),
# con la base de datos ADBD01 creada desde db/schema.sql y el usuario mdifra / adcd1234.
set -e
here=$(cd "$(dirname "$0")" && pwd)
port=${MDIFRA_DB_PORT:-3306}
dir=${MDIFRA_DB_DIR:-/tmp/mdifra-db-$port}
sock=$dir/mysqld.sock
if ! mariadb-admin --socket="$sock" -uroot ping >/dev/null 2>&1; then
  if [ ! -d "$dir/data/mysql" ]; then
    mkdir -p "$dir"
    mariadb-install-db --datadir="$dir/data" --user=root --auth-root-authentication-method=normal >/dev/null
  fi
  setsid mariadbd --datadir="$dir/data" --socket="$sock" --port="$port" --bind-address=127.0.0.1 \
    --user=root --pid-file="$dir/mysqld.pid" --log-error="$dir/error.log" >/dev/null 2>&1 &
  for i in $(seq 1 60); do
    mariadb-admin --socket="$sock" -uroot ping >/dev/null 2>&1 && break
    sleep 0.5
  done
fi
if ! mariadb --socket="$sock" -uroot -e "USE ADBD01" >/dev/null 2>&1; then
  mariadb --socket="$sock" -uroot <<SQL
DELETE FROM mysql.global_priv WHERE User = '';
FLUSH PRIVILEGES;
CREATE DATABASE ADBD01;
CREATE USER IF NOT EXISTS 'mdifra'@'localhost' IDENTIFIED BY 'adcd1234';
CREATE USER IF NOT EXISTS 'mdifra'@'%' IDENTIFIED BY 'adcd1234';
GRANT ALL ON ADBD01.* TO 'mdifra'@'localhost';
GRANT ALL ON ADBD01.* TO 'mdifra'@'%';
SQL
  mariadb --socket="$sock" -uroot ADBD01 < "$here/schema.sql"
fi
echo "MariaDB en 127.0.0.1:$port (socket $sock)"
