#!/bin/bash
# Stand-in for the accounting program the add-in reads from: brings up its ODBC side (MariaDB with the
# sample company, the dialect proxy on (local):9000, both DSNs) and, when present, the XML/HTTP server.
# Usage: start.sh [start|stop|reset|status]   (reset reloads the sample company)
set -e
HERE="$(cd "$(dirname "${BASH_SOURCE[0]}")" && pwd)"
RUN="${ACCT_RUN_DIR:-/var/tmp/acct-standin}"
DB=company
DBPORT="${ACCT_DB_PORT:-3399}"
PROXY_ADDR=127.0.0.2
SOCK="$RUN/mysqld.sock"
MDB=(mariadb --no-defaults --default-character-set=utf8mb4 --socket="$SOCK" -uroot)
driver_lib() { ls /usr/lib/*/odbc/libmaodbc.so /usr/lib/odbc/libmaodbc.so 2>/dev/null | head -1; }

log() { echo "start.sh: $*"; }

alive() { [ -f "$1" ] && kill -0 "$(cat "$1")" 2>/dev/null; }

stop_pid() {
  if alive "$1"; then
    local p; p="$(cat "$1")"; kill "$p" 2>/dev/null || true
    for _ in $(seq 1 50); do kill -0 "$p" 2>/dev/null || break; sleep 0.2; done
  fi
  rm -f "$1"
}

do_stop() {
  stop_pid "$RUN/xmlserver.pid"
  stop_pid "$RUN/proxy.pid"
  stop_pid "$RUN/mysqld.pid"
  log "stopped"
}

install_packages() {
  local need=()
  command -v mariadbd >/dev/null 2>&1 || need+=(mariadb-server)
  command -v odbcinst >/dev/null 2>&1 || need+=(unixodbc)
  [ -n "$(driver_lib)" ] || need+=(odbc-mariadb)
  if [ ${#need[@]} -gt 0 ]; then
    log "installing ${need[*]}"
    apt-get update -qq || true
    DEBIAN_FRONTEND=noninteractive apt-get install -y "${need[@]}"
  fi
}

start_db() {
  mkdir -p "$RUN"
  if alive "$RUN/mysqld.pid" && "${MDB[@]}" -e 'SELECT 1' >/dev/null 2>&1; then return; fi
  if [ ! -d "$RUN/data/mysql" ]; then
    log "initialising MariaDB in $RUN/data"
    mariadb-install-db --no-defaults --datadir="$RUN/data" --user="$(id -un)" --lower-case-table-names=1 \
      --auth-root-authentication-method=socket --skip-test-db >"$RUN/install.log" 2>&1
  fi
  setsid mariadbd --no-defaults --datadir="$RUN/data" --socket="$SOCK" --pid-file="$RUN/mysqld.pid" \
    --port="$DBPORT" --bind-address=127.0.0.1 --user="$(id -un)" --lower-case-table-names=1 \
    --character-set-server=utf8mb4 --collation-server=utf8mb4_general_ci --skip-log-bin \
    --log-error="$RUN/mysqld.err" </dev/null >/dev/null 2>&1 &
  for _ in $(seq 1 150); do "${MDB[@]}" -e 'SELECT 1' >/dev/null 2>&1 && return; sleep 0.2; done
  log "MariaDB did not start, see $RUN/mysqld.err"; exit 1
}

load_db() {
  local sum; sum="$(cat "$HERE/schema.sql" "$HERE/sample.sql" "$HERE/views.sql" | md5sum | cut -d' ' -f1)"
  if [ "$1" != force ] && [ "$(cat "$RUN/loaded.md5" 2>/dev/null)" = "$sum" ] && \
     "${MDB[@]}" -e "SELECT 1 FROM $DB.tl_company LIMIT 1" >/dev/null 2>&1; then return; fi
  log "loading the sample company into database $DB"
  { echo "DROP DATABASE IF EXISTS $DB; CREATE DATABASE $DB CHARACTER SET utf8mb4 COLLATE utf8mb4_general_ci; USE $DB;"
    cat "$HERE/schema.sql" "$HERE/sample.sql" "$HERE/views.sql"
  } | "${MDB[@]}"
  # `acct` (the XML server's user) reads and writes the whole database; `acctodbc`, the user the
  # proxy logs every ODBC client in as, reads the collections only (so catalog listings show no base table).
  { for u in acct acctodbc; do for h in 127.0.0.1 localhost; do
      echo "DROP USER IF EXISTS '$u'@'$h'; CREATE USER '$u'@'$h';"; done; done
    # ... and the books of the other companies loaded (sample.sql gives each its own database).
    for d in $DB $("${MDB[@]}" -N -e "SELECT table_schema FROM information_schema.tables WHERE table_name = 'tl_company' AND table_schema <> '$DB'"); do
      echo "GRANT ALL PRIVILEGES ON \`$d\`.* TO 'acct'@'127.0.0.1'; GRANT ALL PRIVILEGES ON \`$d\`.* TO 'acct'@'localhost';"
    done
    "${MDB[@]}" -N -e "SELECT table_name FROM information_schema.tables WHERE table_schema = '$DB' AND table_name NOT LIKE 'tl\\_%'" |
      while read -r t; do echo "GRANT SELECT ON $DB.\`$t\` TO 'acctodbc'@'127.0.0.1'; GRANT SELECT ON $DB.\`$t\` TO 'acctodbc'@'localhost';"; done
  } | "${MDB[@]}"
  echo "$sum" >"$RUN/loaded.md5"
}

register_odbc() {
  # `SERVER={(local)}` in the add-in's connection strings must reach the proxy.
  if ! grep -qE "^[0-9.]+[[:space:]]+\(local\)([[:space:]]|$)" /etc/hosts 2>/dev/null; then
    echo "$PROXY_ADDR (local)" >>/etc/hosts || log "cannot add '(local)' to /etc/hosts"
  fi
  odbcinst -u -d -n "Tally ODBC Driver" >/dev/null 2>&1 || true
  printf '[Tally ODBC Driver]\nDescription=MariaDB Connector/ODBC behind the accounting stand-in\nDriver=%s\n' "$(driver_lib)" \
    | odbcinst -i -d -r >/dev/null
  for dsn in TallyODBC64_9000 TallyODBC_9000; do
    odbcinst -u -s -l -n "$dsn" >/dev/null 2>&1 || true
    printf '[%s]\nDriver=Tally ODBC Driver\nSERVER=(local)\nPORT=9000\nDATABASE=%s\nUSER=acctodbc\nPASSWORD=\n' "$dsn" "$DB" \
      | odbcinst -i -s -l -r >/dev/null
  done
}

start_proxy() {
  if alive "$RUN/proxy.pid"; then return; fi
  local exe="$HERE/Proxy/bin/Release/net48/AcctSqlProxy.exe"
  if [ ! -f "$exe" ] || [ -n "$(find "$HERE/Proxy" -name '*.vb*' -newer "$exe" 2>/dev/null)" ]; then
    log "building the dialect proxy"
    dotnet build "$HERE/Proxy/AcctSqlProxy.vbproj" -c Release -nologo -v q >"$RUN/proxy-build.log" 2>&1 \
      || { cat "$RUN/proxy-build.log"; exit 1; }
  fi
  setsid mono "$exe" "$PROXY_ADDR" 9000 127.0.0.1 "$DBPORT" acctodbc "$DB" </dev/null >"$RUN/proxy.log" 2>&1 &
  echo $! >"$RUN/proxy.pid"
  for _ in $(seq 1 100); do (exec 3<>"/dev/tcp/$PROXY_ADDR/9000") 2>/dev/null && return; sleep 0.2; done
  log "proxy did not start, see $RUN/proxy.log"; exit 1
}

start_xmlserver() {
  [ -d "$HERE/XmlServer" ] || return 0
  if alive "$RUN/xmlserver.pid"; then return; fi
  local proj; proj="$(ls "$HERE"/XmlServer/*.vbproj 2>/dev/null | head -1)"
  [ -n "$proj" ] || return 0
  log "building the XML server"
  dotnet build "$proj" -c Release -nologo -v q >"$RUN/xmlserver-build.log" 2>&1 || { cat "$RUN/xmlserver-build.log"; exit 1; }
  local exe; exe="$(find "$HERE/XmlServer/bin/Release" -name XmlServer.exe | head -1)"
  # The add-in looks for the program's process by its name, "tally": the server runs under a copy of
  # mono with that name.
  cp -f "$(readlink -f "$(command -v mono)")" "$RUN/tally"
  ACCT_DB_SOCKET="$SOCK" ACCT_DB_PORT="$DBPORT" ACCT_DB_NAME="$DB" \
    setsid "$RUN/tally" "$exe" </dev/null >"$RUN/xmlserver.log" 2>&1 &
  echo $! >"$RUN/xmlserver.pid"
  for _ in $(seq 1 100); do (exec 3<>"/dev/tcp/127.0.0.1/9000") 2>/dev/null && return; sleep 0.2; done
}

case "${1:-start}" in
  stop) do_stop ;;
  status) for p in mysqld proxy xmlserver; do alive "$RUN/$p.pid" && echo "$p running" || echo "$p stopped"; done ;;
  start|reset)
    install_packages
    start_db
    load_db "$([ "$1" = reset ] && echo force)"
    register_odbc
    start_proxy
    start_xmlserver
    log "running (database $DB on 127.0.0.1:$DBPORT, ODBC proxy on (local)=$PROXY_ADDR:9000)" ;;
  *) echo "usage: $0 [start|stop|reset|status]"; exit 2 ;;
esac
