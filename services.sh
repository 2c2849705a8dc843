#!/usr/bin/env bash
# Installs what is missing, starts MariaDB and vsftpd on 127.0.0.1 and creates the database from
# src/schema.sql. Safe to run again: a running server is kept and the schema only adds what is not there.
# Settings (the tests and the example read the same): INVENTORY_DB_SERVER, INVENTORY_DB_PORT,
# INVENTORY_DB_NAME, INVENTORY_DB_USER, INVENTORY_DB_PASSWORD, INVENTORY_FTP_SERVER, INVENTORY_FTP_PATH.
set -e
cd "$(dirname "$0")"
db_server=${INVENTORY_DB_SERVER:-127.0.0.1}
db_port=${INVENTORY_DB_PORT:-3306}
db_name=${INVENTORY_DB_NAME:-inventory}
db_user=${INVENTORY_DB_USER:-inventory}
db_password=${INVENTORY_DB_PASSWORD:-inventory}
ftp_server=${INVENTORY_FTP_SERVER:-ftp://127.0.0.1}
ftp_host=${ftp_server#ftp://}
ftp_path=${INVENTORY_FTP_PATH:-/upload/}
state=/var/tmp/clswebinventory

packages="mono-devel libmono-system-web4.0-cil libmono-i18n4.0-all mariadb-server vsftpd"
missing=$(for p in $packages; do dpkg -s "$p" 2>/dev/null | grep -q '^Status: install ok installed' || echo "$p"; done)
if [ -n "$missing" ]; then
  apt-get update -qq
  DEBIAN_FRONTEND=noninteractive apt-get install -y -qq $missing >/dev/null
fi

mkdir -p "$state"
if ! mariadb-admin --socket="$state/mysqld.sock" ping >/dev/null 2>&1; then
  [ -d "$state/db/mysql" ] || mariadb-install-db --no-defaults --datadir="$state/db" --user=root >/dev/null
  mariadbd --no-defaults --datadir="$state/db" --user=root --bind-address="$db_server" --port="$db_port" \
    --socket="$state/mysqld.sock" --lower-case-table-names=1 --character-set-server=utf8mb4 --skip-name-resolve --log-error="$state/mysqld.log" >/dev/null 2>&1 &
  for i in $(seq 60); do mariadb-admin --socket="$state/mysqld.sock" ping >/dev/null 2>&1 && break; sleep 1; done
fi
mariadb --socket="$state/mysqld.sock" <<SQL
CREATE DATABASE IF NOT EXISTS \`$db_name\`;
CREATE USER IF NOT EXISTS '$db_user'@'%' IDENTIFIED BY '$db_password';
GRANT ALL ON \`$db_name\`.* TO '$db_user'@'%';
SQL
mariadb --socket="$state/mysqld.sock" "$db_name" < src/schema.sql

# vsftpd serves $state/ftp to anonymous users, who may write to and delete from $ftp_path.
mkdir -p "$state/ftp$ftp_path"
chown root "$state/ftp" && chmod 755 "$state/ftp"
chown ftp "$state/ftp$ftp_path"
cat > "$state/vsftpd.conf" <<CONF
listen=YES
listen_ipv6=NO
listen_address=$ftp_host
background=YES
anonymous_enable=YES
no_anon_password=YES
anon_root=$state/ftp
write_enable=YES
anon_upload_enable=YES
anon_other_write_enable=YES
anon_umask=022
local_enable=NO
pasv_enable=YES
pasv_address=$ftp_host
seccomp_sandbox=NO
secure_chroot_dir=/var/run/vsftpd/empty
CONF
mkdir -p /var/run/vsftpd/empty
pgrep -f "vsftpd $state/vsftpd.conf" >/dev/null || vsftpd "$state/vsftpd.conf"
