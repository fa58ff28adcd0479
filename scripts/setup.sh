#!/usr/bin/env bash
# Sourced by test.sh and run.sh: installs what is missing, starts Xvfb (where there is no display)
# and a MariaDB server on 127.0.0.1:3306 with the mailer's schema in the database pelrorex.
set -euo pipefail
ROOT=$(cd "$(dirname "${BASH_SOURCE[0]}")/.." && pwd)
export DEBIAN_FRONTEND=noninteractive MONO_IOMAP=all PATH="$PATH:/usr/sbin:/sbin"

missing=()
command -v mono >/dev/null || missing+=(mono-complete)
command -v Xvfb >/dev/null || missing+=(xvfb)
command -v mariadbd >/dev/null || missing+=(mariadb-server)
command -v xdotool >/dev/null || missing+=(xdotool)
if [ ${#missing[@]} -gt 0 ]; then
  apt-get update -qq
  apt-get install -y -qq "${missing[@]}" >/dev/null
fi

# a display: the current one where its socket is there, else Xvfb on :99
n=${DISPLAY:-}; n=${n#*:}; n=${n%%.*}
if [ -z "$n" ] || ! [ -e "/tmp/.X11-unix/X$n" ]; then
  export DISPLAY=:99
  if ! pgrep -f "Xvfb :99" >/dev/null; then
    rm -f /tmp/.X99-lock /tmp/.X11-unix/X99
    (setsid Xvfb :99 -screen 0 1280x1024x24 >/dev/null 2>&1 &)
    for _ in $(seq 50); do [ -e /tmp/.X11-unix/X99 ] && break; sleep 0.2; done
  fi
fi

# MariaDB in a data folder of its own, table names folded to lower case
DB_DIR=/var/lib/pelrorex-mariadb
SOCK="$DB_DIR/mysqld.sock"
if ! mariadb-admin --socket="$SOCK" -uroot ping >/dev/null 2>&1; then
  if ! [ -d "$DB_DIR/data/mysql" ]; then
    mkdir -p "$DB_DIR/data" && chown -R mysql:mysql "$DB_DIR"
    mariadb-install-db --no-defaults --user=mysql --datadir="$DB_DIR/data" --lower-case-table-names=1 >/dev/null
  fi
  (setsid mariadbd --no-defaults --user=mysql --datadir="$DB_DIR/data" --socket="$SOCK" \
    --port=3306 --bind-address=127.0.0.1 --lower-case-table-names=1 --character-set-server=utf8mb4 \
    --pid-file="$DB_DIR/mysqld.pid" --log-error="$DB_DIR/error.log" >/dev/null 2>&1 &)
  for _ in $(seq 60); do mariadb-admin --socket="$SOCK" -uroot ping >/dev/null 2>&1 && break; sleep 0.5; done
fi
mariadb --socket="$SOCK" -uroot <<'SQL'
CREATE DATABASE IF NOT EXISTS pelrorex CHARACTER SET utf8mb4;
CREATE USER IF NOT EXISTS 'pelrorex'@'127.0.0.1' IDENTIFIED BY 'pelrorex';
CREATE USER IF NOT EXISTS 'pelrorex'@'localhost' IDENTIFIED BY 'pelrorex';
GRANT ALL ON pelrorex.* TO 'pelrorex'@'127.0.0.1';
GRANT ALL ON pelrorex.* TO 'pelrorex'@'localhost';
SQL
if [ -f "$ROOT/001_PelroRex/src/Datenbank/schema.sql" ]; then
  mariadb --socket="$SOCK" -uroot pelrorex < "$ROOT/001_PelroRex/src/Datenbank/schema.sql"
fi
