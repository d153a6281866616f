#!/usr/bin/env bash
# Starts what the tests and the example need, runs one of them, and stops it all again:
# PostgreSQL with a fresh database welnono holding src/Database/schema.sql, and the SQL Server
# stand-in (stubs/SqlServer) that hands the library's calls on to it. Run as root.
#   bash run.sh test                                                builds and runs the tests
#   bash run.sh example '<BillsPay><BranchCode>001</BranchCode></BillsPay>'   the example caller
set -euo pipefail
cd "$(dirname "$0")"
what=${1:?usage: bash run.sh test | example XML}
shift

read -r pgver pgname pgport pgstatus _ < <(pg_lsclusters -h | head -1)
stop_pg=
if [ "$pgstatus" != online ]; then pg_ctlcluster "$pgver" "$pgname" start; stop_pg=1; fi
server=
cleanup() {
  [ -n "$server" ] && kill "$server" 2>/dev/null || true
  [ -n "$stop_pg" ] && pg_ctlcluster "$pgver" "$pgname" stop || true
}
trap cleanup EXIT

runuser -u postgres -- psql -q -p "$pgport" -v ON_ERROR_STOP=1 <<'SQL'
DROP DATABASE IF EXISTS welnono;
DROP ROLE IF EXISTS welnono;
CREATE ROLE welnono LOGIN PASSWORD 'welnono';
CREATE DATABASE welnono OWNER welnono;
SQL
db() { PGPASSWORD=welnono psql -q -h 127.0.0.1 -p "$pgport" -U welnono -d welnono -v ON_ERROR_STOP=1 "$@"; }
db -f src/Database/schema.sql

dotnet build stubs/SqlServer/SqlServer.vbproj -v q -nologo
mono stubs/SqlServer/bin/Debug/net48/SqlServer.exe &
server=$!
port=$(grep -o 'key="Port" value="[0-9]*"' stubs/SqlServer/App.config | grep -o '[0-9][0-9]*')
for _ in $(seq 100); do (exec 3<>"/dev/tcp/127.0.0.1/$port") 2>/dev/null && break; sleep 0.2; done

case "$what" in
  test) dotnet test tests/WELNONO.Tests/WELNONO.Tests.vbproj ;;
  example)
    db -f src/Database/sample.sql
    dotnet build example/Example.vbproj -v q -nologo
    mono example/bin/Debug/net48/Example.exe "$@" ;;
  *) echo "usage: bash run.sh test | example XML" >&2; exit 2 ;;
esac
