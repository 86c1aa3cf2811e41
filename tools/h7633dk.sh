#!/usr/bin/env bash
# H7633DK 発注入庫残集計: install, start services, build, then test or start the program.
#   bash tools/h7633dk.sh test     install + PostgreSQL + CUPS + Xvfb + build + tests
#   bash tools/h7633dk.sh start    install + PostgreSQL (sample data) + build + start the program
set -euo pipefail
cd "$(dirname "$0")/.."
mode=${1:-test}

# --- packages (Mono, Xvfb, CUPS PDF printer, CJK fonts, PDF tools) ---
need=""
for p in mono-complete xvfb xauth cups printer-driver-cups-pdf fonts-noto-cjk poppler-utils poppler-data postgresql; do
  dpkg -s "$p" >/dev/null 2>&1 || need="$need $p"
done
if [ -n "$need" ]; then
  apt-get update -qq
  DEBIAN_FRONTEND=noninteractive apt-get install -y -qq $need >/dev/null
fi

# --- PostgreSQL (stands in for the Oracle server), database h7633dk on 127.0.0.1 ---
pg_ctlcluster 15 main start 2>/dev/null || true
for i in $(seq 30); do pg_isready -q -h 127.0.0.1 && break; sleep 1; done
su postgres -c "psql -qtAc \"SELECT 1 FROM pg_roles WHERE rolname='h7633dk'\"" | grep -q 1 ||
  su postgres -c "psql -qc \"CREATE ROLE h7633dk LOGIN PASSWORD 'h7633dk' CREATEDB\""
for db in h7633dk h7633dk_test; do
  su postgres -c "psql -qtAc \"SELECT 1 FROM pg_database WHERE datname='$db'\"" | grep -q 1 ||
    su postgres -c "createdb -O h7633dk $db"
done
export PGPASSWORD=h7633dk
psql -q -h 127.0.0.1 -U h7633dk -d h7633dk -v ON_ERROR_STOP=1 -f src/DB/H7633DK_schema.sql -f src/DB/H7633DK_sample.sql 2>&1 | grep -v NOTICE || true

# --- CUPS with its PDF printer (stands in for the printer; output in $HOME/PDF) ---
if ! lpstat -r 2>/dev/null | grep -q "is running"; then (cupsd || /usr/sbin/cupsd) 2>/dev/null || true; sleep 2; fi
lpstat -p PDF >/dev/null 2>&1 || lpadmin -p PDF -v cups-pdf:/ -E -m lsb/usr/cups-pdf/CUPS-PDF_opt.ppd
lpoptions -d PDF >/dev/null

# --- X display ---
export DISPLAY=${DISPLAY:-:99}
if ! pgrep -f "Xvfb $DISPLAY" >/dev/null; then
  Xvfb "$DISPLAY" -screen 0 1280x1024x24 >/dev/null 2>&1 &
  sleep 2
fi
export MONO_IOMAP=all

# --- build ---
dotnet build -nologo -v q -clp:ErrorsOnly tests/H7633DK.Tests.vbproj -o out/tests
dotnet build -nologo -v q -clp:ErrorsOnly src/H7633DK.vbproj -o out/app

case "$mode" in
  test)  mono out/tests/H7633DK.Tests.exe ;;
  start) cd out/app && exec mono H7633DK.exe "${@:2}" ;;
esac
