#!/usr/bin/env bash
# Builds and runs the tests: a throwaway PostgreSQL cluster (port 55432) and Xvfb (:95), both stopped at the end.
set -eu
top=$(cd "$(dirname "$0")/.." && pwd)
work=$(mktemp -d /tmp/mt2313-test.XXXXXX)
chown postgres "$work" 2>/dev/null || true
export PGPORT=55432 MT2313_TEST_DB="Host=127.0.0.1;Port=55432;Username=postgres;Database=mt2313"
stop() {
  su postgres -c "pg_ctl -D '$work/pg' -m fast stop" >/dev/null 2>&1 || true
  [ -n "${xpid:-}" ] && kill "$xpid" 2>/dev/null || true
  rm -rf "$work"
}
trap stop EXIT
su postgres -c "initdb -D '$work/pg' --auth=trust -E UTF8 --locale=C.UTF-8" >/dev/null
su postgres -c "pg_ctl -D '$work/pg' -o '-p 55432 -k $work -c listen_addresses=127.0.0.1' -l '$work/pg.log' -w start" >/dev/null
psql -h 127.0.0.1 -U postgres -d postgres -qc "CREATE DATABASE mt2313"
psql -h 127.0.0.1 -U postgres -d mt2313 -q -v ON_ERROR_STOP=1 -f "$top/db/schema.sql"
Xvfb :95 -screen 0 1280x1024x24 >/dev/null 2>&1 & xpid=$!
export DISPLAY=:95 MONO_IOMAP=all
cd "$top"
dotnet test tests/MT2313.Tests.vbproj "$@"
