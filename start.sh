#!/bin/bash
# Starts the program with what it needs from stubs/, e.g. ./start.sh voli 3000
# (arguments: pratiche|espletamenti|biglietti|voli <reportIndex> [periodo], or tabella <file.mdb>).
# Sample .mdb files and report layouts are laid beside the program when they are missing.
set -euo pipefail
cd "$(dirname "$0")"
dotnet build 001_ObretorStatisticheLibrary/src/ObretorStatisticheLibrary.vbproj -nologo -v q >/dev/null
bin=001_ObretorStatisticheLibrary/src/bin/Debug/net48
for sql in stubs/data/*.sql; do
    db="$bin/$(basename "$sql" .sql).mdb"
    [ -f "$db" ] || sqlite3 "$db" < "$sql"
done
cp -n stubs/layouts/*.rpt "$bin"/
export LANG=it_IT.UTF-8 MONO_IOMAP=all ODBCSYSINI="$PWD/stubs/criteria" PGHOST=127.0.0.1
exec mono "$bin/ObretorStatisticheLibrary.exe" "$@"
