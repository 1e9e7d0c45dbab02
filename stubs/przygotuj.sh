#!/usr/bin/env bash
# Przygotowuje to, czego program potrzebuje na tym komputerze (wołany przez testy.sh i start.sh):
# pakiety Debiana (mono-complete, xvfb, postgresql), PostgreSQL z zastępczą bazą ERP (stubs/erp_zastepcza.sql;
# ładowaną od nowa, gdy BAZA_OD_NOWA=1 albo gdy jej brak), build, zastępczy serwer GUS i licencji
# (stubs/JK_SerwerZastepczy, port 18080) oraz Xvfb, gdy nie ma DISPLAY.
set -e
KATALOG=$(cd "$(dirname "${BASH_SOURCE[0]}")/.." && pwd)
cd "$KATALOG"

brak=""
command -v mono >/dev/null || brak="$brak mono-complete"
command -v Xvfb >/dev/null || brak="$brak xvfb"
command -v pg_ctlcluster >/dev/null || brak="$brak postgresql"
if [ -n "$brak" ]; then
  apt-get update -qq
  DEBIAN_FRONTEND=noninteractive apt-get install -y -qq $brak >/dev/null
fi

wersja=$(ls /etc/postgresql | sort -V | tail -n 1)
pg_ctlcluster "$wersja" main start 2>/dev/null || true
until pg_isready -h 127.0.0.1 -q; do sleep 1; done
su postgres -c "psql -tAc \"select 1 from pg_roles where rolname = 'jk'\"" | grep -q 1 \
  || su postgres -c "psql -qc \"create role jk login password 'jk'\""
su postgres -c "psql -tAc \"select 1 from pg_database where datname = 'jk_erp'\"" | grep -q 1 \
  || su postgres -c "createdb -O jk jk_erp"
export PGPASSWORD=jk
if [ "${BAZA_OD_NOWA:-0}" = 1 ] || ! psql -h 127.0.0.1 -U jk -d jk_erp -tAc "select 1 from pg_namespace where nspname = 'cdn'" | grep -q 1; then
  psql -q -h 127.0.0.1 -U jk -d jk_erp -v ON_ERROR_STOP=1 -f stubs/erp_zastepcza.sql
fi

dotnet build JK_XL_VATdoPliku.sln -nologo -v q -clp:ErrorsOnly
# zastępczy dostawca bazy (App.config) obok programu
cp -n stubs/JK_SqlZastepczy/bin/Debug/net48/*.dll src/bin/Debug/net48/

if ! (exec 3<>/dev/tcp/127.0.0.1/18080) 2>/dev/null; then
  nohup mono stubs/JK_SerwerZastepczy/bin/Debug/net48/JK_SerwerZastepczy.exe 18080 >/tmp/JK_SerwerZastepczy.log 2>&1 &
  until (exec 3<>/dev/tcp/127.0.0.1/18080) 2>/dev/null; do sleep 1; done
fi

if [ -z "${DISPLAY:-}" ]; then
  export DISPLAY=:99
  pgrep -f "Xvfb :99" >/dev/null || { nohup Xvfb :99 -screen 0 1280x1024x24 >/tmp/Xvfb.log 2>&1 & sleep 2; }
fi
export MONO_IOMAP=all
