#!/usr/bin/env bash
# Installs what a new machine lacks (Debian packages), starts PostgreSQL with the database from db/,
# and CUPS with a CUPS-PDF queue as the printer. Safe to run again.
set -e
cd "$(dirname "$0")"
pkgs="mono-complete xvfb xauth fonts-ipafont-gothic cups printer-driver-cups-pdf postgresql"
missing=""
for p in $pkgs; do dpkg -s "$p" >/dev/null 2>&1 || missing="$missing $p"; done
if [ -n "$missing" ]; then
  apt-get update -qq
  DEBIAN_FRONTEND=noninteractive apt-get install -y -qq $missing >/dev/null
fi

# PostgreSQL: role and database mt2901 (as in src/INI/初期設定.xml), then the schema
ver=$(ls /usr/lib/postgresql | sort -n | tail -1)
pg_lsclusters -h | grep -q "^$ver main" || pg_createcluster "$ver" main >/dev/null
if ! pg_isready -q -h localhost; then
  # a server that no longer runs leaves its pid file and socket lock; another process may now hold that PID
  pgrep -u postgres -x postgres >/dev/null ||
    rm -f /var/run/postgresql/.s.PGSQL.* "/var/lib/postgresql/$ver/main/postmaster.pid"
  pg_ctlcluster "$ver" main start || true
fi
for i in $(seq 30); do pg_isready -q -h localhost && break; sleep 1; done
pg_isready -h localhost || { tail -n 5 "/var/log/postgresql/postgresql-$ver-main.log"; exit 1; }
su postgres -c "psql -qtAc \"SELECT 1 FROM pg_roles WHERE rolname='mt2901'\"" | grep -q 1 ||
  su postgres -c "psql -qc \"CREATE ROLE mt2901 LOGIN PASSWORD 'mt2901'\""
su postgres -c "psql -qtAc \"SELECT 1 FROM pg_database WHERE datname='mt2901'\"" | grep -q 1 ||
  su postgres -c "createdb -O mt2901 mt2901"
PGPASSWORD=mt2901 psql -q -h localhost -U mt2901 -d mt2901 -v ON_ERROR_STOP=1 -f db/schema.sql

# CUPS with the CUPS-PDF queue "PDF" as the default printer (a print lands in ~/PDF of the user)
pgrep -x cupsd >/dev/null || (/usr/sbin/cupsd && sleep 2)
lpstat -p PDF >/dev/null 2>&1 || lpadmin -p PDF -E -v cups-pdf:/ -m lsb/usr/cups-pdf/CUPS-PDF_opt.ppd 2>/dev/null ||
  lpadmin -p PDF -E -v cups-pdf:/ -m "$(lpinfo -m | grep -i cups-pdf | head -1 | cut -d' ' -f1)"
lpadmin -d PDF
