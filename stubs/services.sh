#!/bin/bash
# Starts (start) or stops (stop) what stands in for SQL Server: PostgreSQL 15, run as its own user with
# its data in .pg/ (ignored by git), and the TDS stand-in (stubs/TdsServer) on 127.0.0.1:14330.
set -e
ROOT="$(cd "$(dirname "$0")/.." && pwd)"
PG="$ROOT/.pg"
BIN=/usr/lib/postgresql/15/bin
PGPORT=5433
TDSPORT=14330
as_pg() { runuser -u postgres -- "$@"; }

case "$1" in
start)
  mkdir -p "$PG"; chown postgres "$PG"
  d="$ROOT"; while [ "$d" != "/" ]; do chmod o+x "$d"; d="$(dirname "$d")"; done
  if [ ! -f "$PG/data/PG_VERSION" ]; then
    as_pg $BIN/initdb -D "$PG/data" -U postgres -A trust -E UTF8 --locale=C.UTF-8 >/dev/null
  fi
  if ! as_pg $BIN/pg_ctl -D "$PG/data" status >/dev/null 2>&1; then
    as_pg $BIN/pg_ctl -D "$PG/data" -l "$PG/postgres.log" -w -o "-p $PGPORT -k $PG -c listen_addresses=127.0.0.1" start >/dev/null
  fi
  if ! (exec 3<>/dev/tcp/127.0.0.1/$TDSPORT) 2>/dev/null; then
    dotnet build "$ROOT/stubs/TdsServer/TdsServer.vbproj" -c Release -o "$PG/tds" >/dev/null
    nohup dotnet "$PG/tds/TdsServer.dll" $TDSPORT "Host=127.0.0.1;Port=$PGPORT;Username=postgres" >"$PG/tds.log" 2>&1 &
    echo $! >"$PG/tds.pid"
    for i in $(seq 1 60); do (exec 3<>/dev/tcp/127.0.0.1/$TDSPORT) 2>/dev/null && break; sleep 0.5; done
  fi
  echo "PostgreSQL on 127.0.0.1:$PGPORT, SQL Server stand-in on 127.0.0.1:$TDSPORT"
  ;;
stop)
  [ -f "$PG/tds.pid" ] && kill "$(cat "$PG/tds.pid")" 2>/dev/null || true
  rm -f "$PG/tds.pid"
  as_pg $BIN/pg_ctl -D "$PG/data" -m fast stop >/dev/null 2>&1 || true
  ;;
esac
