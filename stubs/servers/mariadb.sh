#!/usr/bin/env bash
# Stand-in for the SQL Server instance: a private MariaDB on 127.0.0.1:3306 holding the program's own
# database (db/) and the ERP's company databases (stubs/erp/).
#   mariadb.sh start    start it (created and loaded the first time)
#   mariadb.sh reload   drop and load every database again
#   mariadb.sh stop
# USGO_DB_PORT and USGO_DB_DIR give a second instance its own port and folder (default 3306 and
# /var/tmp/usgo-mariadb); the ini's host then names it as 127.0.0.1,<port>.
set -e
here=$(cd "$(dirname "$0")" && pwd); root=$(cd "$here/../.." && pwd)
port=${USGO_DB_PORT:-3306}; data=${USGO_DB_DIR:-/var/tmp/usgo-mariadb}; sock=$data/mysqld.sock
sql() { mariadb --socket="$sock" -uroot "$@"; }
running() { mariadb-admin --socket="$sock" -uroot ping >/dev/null 2>&1; }
load() {
  for f in "$root"/stubs/erp/*.sql "$root"/db/*.sql; do
    [ -f "$f" ] && sql < "$f"
  done
  sql -e "CREATE USER IF NOT EXISTS 'forecash'@'localhost' IDENTIFIED BY 'forecash';
          CREATE USER IF NOT EXISTS 'forecash'@'127.0.0.1' IDENTIFIED BY 'forecash';
          GRANT ALL ON *.* TO 'forecash'@'localhost'; GRANT ALL ON *.* TO 'forecash'@'127.0.0.1';"
  # Frm_CreaMovSardinia opens its own connection to MINERA_Net as uid=utente_app with a typed
  # password; this stand-in login takes the password utente_app.
  sql -e "CREATE USER IF NOT EXISTS 'utente_app'@'localhost' IDENTIFIED BY 'utente_app';
          CREATE USER IF NOT EXISTS 'utente_app'@'127.0.0.1' IDENTIFIED BY 'utente_app';
          GRANT ALL ON MINERA_Net.* TO 'utente_app'@'localhost'; GRANT ALL ON MINERA_Net.* TO 'utente_app'@'127.0.0.1';"
  # The anonymous accounts made by mariadb-install-db would shadow these logins from some hosts.
  for h in $(sql -N -e "SELECT host FROM mysql.user WHERE user = ''"); do
    sql -e "DROP USER ''@'$h'"
  done
}
case "${1:-start}" in
  start)
    running && exit 0
    [ "$port" = 3306 ] && { (service mariadb stop || true) >/dev/null 2>&1; }
    fresh=0
    if [ ! -d "$data/mysql" ]; then
      mkdir -p "$data"; chown mysql:mysql "$data" 2>/dev/null || true
      mariadb-install-db --datadir="$data" --user=mysql --auth-root-authentication-method=socket \
        --lower-case-table-names=1 >/dev/null
      fresh=1
    fi
    mariadbd --datadir="$data" --socket="$sock" --port="$port" --bind-address=127.0.0.1 --user=mysql \
      --pid-file="$data/mysqld.pid" --log-error="$data/error.log" --lower-case-table-names=1 \
      --character-set-server=utf8mb4 --collation-server=utf8mb4_general_ci \
      --sql-mode=NO_BACKSLASH_ESCAPES,NO_ENGINE_SUBSTITUTION --skip-log-bin >/dev/null 2>&1 &
    for i in $(seq 60); do running && break; sleep 0.5; done
    running || { cat "$data/error.log"; exit 1; }
    if [ $fresh = 1 ]; then load; fi
    ;;
  reload)
    "$0" start
    for d in $(sql -N -e "SHOW DATABASES" | grep -vE '^(mysql|information_schema|performance_schema|sys)$'); do
      sql -e "DROP DATABASE \`$d\`"
    done
    load
    ;;
  stop)
    running && mariadb-admin --socket="$sock" -uroot shutdown || true
    ;;
esac
