#!/usr/bin/env bash
# Stand-in for the bank's core-banking server (DSN kaplink) and the provisions server (DSN RMG):
# a MariaDB server on this machine only, on a socket and 127.0.0.1:3307. Creates its data folder
# (/tmp/efass-corebanking) when missing, starts it, and loads corebanking.sql afresh; safe to run
# twice. The DSNs are in odbc.ini beside this file (export ODBCINI=<this folder>/odbc.ini).
set -e
here=$(cd "$(dirname "$0")" && pwd)
data=/tmp/efass-corebanking
sock=$data/mysqld.sock
if [ ! -f "$data/installed" ]; then
  mkdir -p "$data"
  mariadb-install-db --datadir="$data/db" --user=root --auth-root-authentication-method=normal >/dev/null
  touch "$data/installed"
fi
if ! mariadb-admin --socket="$sock" -uroot ping >/dev/null 2>&1; then
  mariadbd --datadir="$data/db" --socket="$sock" --port=3307 --bind-address=127.0.0.1 \
    --pid-file="$data/mysqld.pid" --user=root --skip-log-bin >"$data/mysqld.log" 2>&1 &
  for i in $(seq 60); do
    mariadb-admin --socket="$sock" -uroot ping >/dev/null 2>&1 && break
    sleep 1
  done
fi
mariadb --socket="$sock" -uroot < "$here/corebanking.sql"
