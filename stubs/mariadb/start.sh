#!/usr/bin/env bash
# Stands in for the SQL Server instance the actions use: starts MariaDB (Unix socket and
# 127.0.0.1:3306), lets the OS user log in by unix_socket (Windows authentication) and the SQL
# login $MES_SA_USER/$MES_SA_PASSWORD over TCP (SQL authentication), then (re)creates the database
# $MES_DATABASE from db/*.sql in name order. Running it again is fine.
set -euo pipefail

HERE="$(cd "$(dirname "${BASH_SOURCE[0]}")" && pwd)"
DBDIR="$(cd "$HERE/../../db" && pwd)"
SOCK=/run/mysqld/mysqld.sock
SA_USER="${MES_SA_USER:-sa}"
SA_PASSWORD="${MES_SA_PASSWORD:-sa-Passw0rd}"
DATABASE="${MES_DATABASE:-MESActionDB}"
# Where the ADODB stand-in keeps the "files" of a detached database (sp_helpdb / sp_detach_db).
DATA_FILES="${ADODB_DATA_DIR:-/var/lib/adodb-data}"
ME="$(id -un)"

SUDO=""
[ "$(id -u)" -ne 0 ] && SUDO="sudo -n"

mkdir -p "$DATA_FILES" 2>/dev/null || $SUDO mkdir -p "$DATA_FILES"
chmod 1777 "$DATA_FILES" 2>/dev/null || $SUDO chmod 1777 "$DATA_FILES" || true

admin() { $SUDO mariadb --protocol=socket -S "$SOCK" -u root "$@"; }

if ! $SUDO mariadb-admin --protocol=socket -S "$SOCK" -u root ping >/dev/null 2>&1; then
    $SUDO mkdir -p /run/mysqld
    $SUDO chown mysql:mysql /run/mysqld
    if [ ! -d /var/lib/mysql/mysql ]; then
        $SUDO mariadb-install-db --user=mysql --datadir=/var/lib/mysql >/dev/null
    fi
    $SUDO bash -c "nohup /usr/sbin/mariadbd --user=mysql --datadir=/var/lib/mysql \
        --socket=$SOCK --bind-address=127.0.0.1 --port=3306 >/var/log/mariadbd-stand-in.log 2>&1 &"
    for _ in $(seq 1 60); do
        $SUDO mariadb-admin --protocol=socket -S "$SOCK" -u root ping >/dev/null 2>&1 && break
        sleep 1
    done
fi
$SUDO mariadb-admin --protocol=socket -S "$SOCK" -u root ping >/dev/null

sql_quote() { printf "%s" "$1" | sed "s/\\\\/\\\\\\\\/g; s/'/''/g"; }
U="$(sql_quote "$ME")"
SU="$(sql_quote "$SA_USER")"
SP="$(sql_quote "$SA_PASSWORD")"

{
    if [ "$ME" != root ]; then
        echo "CREATE USER IF NOT EXISTS '$U'@'localhost' IDENTIFIED VIA unix_socket;"
        echo "GRANT ALL PRIVILEGES ON *.* TO '$U'@'localhost' WITH GRANT OPTION;"
    fi
    for H in localhost 127.0.0.1; do
        echo "CREATE USER IF NOT EXISTS '$SU'@'$H' IDENTIFIED BY '$SP';"
        echo "ALTER USER '$SU'@'$H' IDENTIFIED BY '$SP';"
        echo "GRANT ALL PRIVILEGES ON *.* TO '$SU'@'$H' WITH GRANT OPTION;"
    done
    echo "FLUSH PRIVILEGES;"
    # Hand-run queries behave like the stand-in's sessions: [brackets] and "double quotes" quote names.
    echo "SET GLOBAL sql_mode = 'STRICT_TRANS_TABLES,ERROR_FOR_DIVISION_BY_ZERO,NO_AUTO_CREATE_USER,NO_ENGINE_SUBSTITUTION';"
    echo "DROP DATABASE IF EXISTS \`$DATABASE\`;"
    echo "CREATE DATABASE \`$DATABASE\`;"
} | admin

# The schema is written in MariaDB's default dialect.
for f in "$DBDIR"/*.sql; do
    [ -e "$f" ] || continue
    admin "$DATABASE" < "$f"
done
rm -f "$DATA_FILES/$DATABASE.mdf" "$DATA_FILES/${DATABASE}_log.ldf"

admin -e "SET GLOBAL sql_mode = 'STRICT_TRANS_TABLES,ERROR_FOR_DIVISION_BY_ZERO,NO_AUTO_CREATE_USER,NO_ENGINE_SUBSTITUTION,MSSQL';"
echo "MariaDB ready: socket $SOCK (user $ME), 127.0.0.1:3306 (user $SA_USER), database $DATABASE"
