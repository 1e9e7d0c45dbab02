#!/usr/bin/env bash
# Uruchamia program na zastępczej bazie (PostgreSQL) i zastępczym serwerze GUS i licencji.
set -e
source "$(dirname "$0")/stubs/przygotuj.sh"
cd src/bin/Debug/net48
exec mono JK_XL_VATdoPliku.exe
