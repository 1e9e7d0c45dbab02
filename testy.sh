#!/usr/bin/env bash
# Buduje program i przechodzi wszystkie testy na zastępczej bazie i zastępczym serwerze.
set -e
BAZA_OD_NOWA=1 source "$(dirname "$0")/stubs/przygotuj.sh"
dotnet test JK_XL_VATdoPliku.sln --no-build -nologo
