#!/usr/bin/env bash
# Starts and stops the stand-ins for what can't be had here:
#   MariaDB 10.11 (behind the SQL Server stand-in) with db/ loaded, stubs/sqlserver (SQL Server, TDS 7.4),
#   stubs/onbase (OnBase integration layer), stubs/avaloq (Avaloq) and an SMTP server (Debian's python3-aiosmtpd,
#   each mail kept as a file in the Maildir $EDKB_RUN/mail/new).
# Usage: stubs/standins.sh start|stop
# Everything listens on 127.0.0.1 only. Pids and logs go to $EDKB_RUN (default /tmp/edkb-standins);
# `stop` ends only the processes whose pid files `start` wrote there.
# db/<database>/*.sql are loaded in name order, each with @dbdir set to the absolute path of db/ (for LOAD_FILE;
# secure_file_priv stays empty). Assumes the solution is built (stubs/sqlserver/bin/<Configuration>/net48/sqlserver.exe).
#
# To add a stand-in: write start_<name> (start it with start_bg, then wait_port), add <name> to STANDINS.
set -euo pipefail

ROOT="$(cd "$(dirname "${BASH_SOURCE[0]}")/.." && pwd)"
RUN="${EDKB_RUN:-/tmp/edkb-standins}"
MARIADB_PORT="${MARIADB_PORT:-33306}"
SQLSERVER_PORT="${SQLSERVER_PORT:-14330}"
DATABASES="edoka edoka_journale edoka_doktypmapping"
STANDINS="mariadb sqlserver onbase avaloq smtp"   # started in this order, stopped in reverse

MY="$RUN/mariadb"
SOCK="$MY/mysqld.sock"
mariadb_root() { mariadb --no-defaults -S "$SOCK" -u root "$@"; }

# start_bg NAME COMMAND...: runs COMMAND in the background, log $RUN/NAME.log, pid $RUN/NAME.pid
start_bg() {
  local name="$1"; shift
  "$@" >"$RUN/$name.log" 2>&1 &
  echo $! >"$RUN/$name.pid"
}

# wait_port NAME PORT: waits until something accepts connections on 127.0.0.1:PORT (60 s)
wait_port() {
  local name="$1" port="$2" i
  for i in $(seq 1 120); do
    if (exec 3<>"/dev/tcp/127.0.0.1/$port") 2>/dev/null; then echo "$name: 127.0.0.1:$port"; return 0; fi
    if ! kill -0 "$(cat "$RUN/$name.pid")" 2>/dev/null; then break; fi
    sleep 0.5
  done
  echo "$name antwortet nicht auf Port $port; Log:" >&2
  tail -n 30 "$RUN/$name.log" >&2 || true
  return 1
}

start_mariadb() {
  mkdir -p "$MY"
  cat >"$MY/my.cnf" <<EOF
[mysqld]
datadir=$MY/data
socket=$SOCK
pid-file=$MY/mysqld.pid
port=$MARIADB_PORT
bind-address=127.0.0.1
lower_case_table_names=1
character-set-server=utf8mb4
collation-server=utf8mb4_general_ci
max_allowed_packet=256M
secure-file-priv=
skip-name-resolve
EOF
  local as_user=()
  if [ "$(id -u)" = 0 ]; then as_user=(--user=root); fi
  if [ ! -d "$MY/data/mysql" ]; then
    mariadb-install-db --defaults-file="$MY/my.cnf" "${as_user[@]}" --auth-root-authentication-method=normal \
      --skip-test-db >"$RUN/mariadb-install.log" 2>&1 || { cat "$RUN/mariadb-install.log" >&2; return 1; }
  fi
  start_bg mariadb mariadbd --defaults-file="$MY/my.cnf" "${as_user[@]}"
  local i
  for i in $(seq 1 120); do
    if mariadb-admin --no-defaults -S "$SOCK" -u root ping >/dev/null 2>&1; then break; fi
    sleep 0.5
  done
  wait_port mariadb "$MARIADB_PORT"
  mariadb_root <<'EOF'
CREATE USER IF NOT EXISTS 'edoka'@'127.0.0.1' IDENTIFIED BY 'edoka';
CREATE USER IF NOT EXISTS 'edoka'@'localhost' IDENTIFIED BY 'edoka';
GRANT ALL PRIVILEGES ON *.* TO 'edoka'@'127.0.0.1';
GRANT ALL PRIVILEGES ON *.* TO 'edoka'@'localhost';
FLUSH PRIVILEGES;
EOF
  local d f
  for d in $DATABASES; do
    mariadb_root -e "DROP DATABASE IF EXISTS \`$d\`; CREATE DATABASE \`$d\`;"
    for f in $(ls "$ROOT/db/$d/"*.sql 2>/dev/null | LC_ALL=C sort); do
      { echo "SET @dbdir = '$ROOT/db';"; cat "$f"; } | mariadb_root "$d" || { echo "Fehler beim Laden von $f" >&2; return 1; }
    done
  done
}

# start_exe NAME PORT ARGS...: runs the newest build of stubs/NAME/NAME.exe under mono
start_exe() {
  local name="$1" port="$2" exe; shift 2
  exe="$(ls -t "$ROOT"/stubs/$name/bin/*/net48/$name.exe 2>/dev/null | head -n 1)"
  if [ -z "$exe" ]; then echo "stubs/$name ist nicht gebaut (dotnet build EDKB.slnx)" >&2; return 1; fi
  start_bg "$name" mono "$exe" "$@"
  wait_port "$name" "$port"
}

start_sqlserver() {
  start_exe sqlserver "$SQLSERVER_PORT" "$SQLSERVER_PORT" "Server=127.0.0.1;Port=$MARIADB_PORT;User ID=edoka;Password=edoka"
}

start_onbase() { start_exe onbase 18080 "http://127.0.0.1:18080/"; }
start_avaloq() { start_exe avaloq 18081 "http://127.0.0.1:18081/"; }

start_smtp() {
  mkdir -p "$RUN/mail/tmp" "$RUN/mail/new" "$RUN/mail/cur"
  start_bg smtp /usr/bin/python3 -m aiosmtpd -n -l 127.0.0.1:2525 -c aiosmtpd.handlers.Mailbox "$RUN/mail"
  wait_port smtp 2525
}

# stop_one NAME: ends the process recorded in $RUN/NAME.pid, if it is still the one started here
stop_one() {
  local name="$1" pidfile="$RUN/$1.pid" pid i
  [ -f "$pidfile" ] || return 0
  pid="$(cat "$pidfile")"
  if kill -0 "$pid" 2>/dev/null && tr '\0' ' ' <"/proc/$pid/cmdline" | grep -q -- "$name"; then
    kill "$pid" 2>/dev/null || true
    for i in $(seq 1 60); do kill -0 "$pid" 2>/dev/null || break; sleep 0.5; done
    kill -9 "$pid" 2>/dev/null || true
  fi
  rm -f "$pidfile"
}

stop_all() {
  local s
  for s in $(echo "$STANDINS" | tr ' ' '\n' | tac); do stop_one "$s"; done
}

case "${1:-}" in
  start)
    mkdir -p "$RUN"
    stop_all   # a former start's processes, if any
    for s in $STANDINS; do "start_$s" || { stop_all; exit 1; }; done
    echo "Stand-ins laufen (pids in $RUN)."
    ;;
  stop)
    stop_all
    echo "Stand-ins beendet."
    ;;
  *)
    echo "Aufruf: $0 start|stop" >&2
    exit 2
    ;;
esac
