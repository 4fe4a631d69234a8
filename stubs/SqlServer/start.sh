#!/bin/bash
# Stand-in for SQL Server (the TDS listener) that hands statements to PostgreSQL: start script.
# Usage (as root): stubs/SqlServer/start.sh <rundir>
# Starts Debian's PostgreSQL cluster, recreates the stand-in's database (login "SES_APP"), starts
# SqlServer.exe on 127.0.0.1:${SQLSERVER_PORT:-1433} (pid and log in <rundir>), then loads every
# 002_SES/sql/*.sql in name order into the catalog named by its first line: "-- catalog: Dalrimex".
set -euo pipefail
RUN="${1:?usage: start.sh <rundir>}"
mkdir -p "$RUN"; RUN="$(cd "$RUN" && pwd)"
HERE="$(cd "$(dirname "$0")" && pwd)"; ROOT="$(cd "$HERE/../.." && pwd)"
PORT="${SQLSERVER_PORT:-1433}"; PGDB=sqlserver; LOGIN=SES_APP; PASSWORD=SES2026PWD
EXE="$HERE/bin/Release/net48/SqlServer.exe"
[ -f "$EXE" ] || dotnet build "$HERE/SqlServer.vbproj" -c Release -nologo -v q

# PostgreSQL (Debian's cluster "main" of the newest installed version)
VER="$(ls /usr/lib/postgresql | sort -n | tail -1)"
if ! pg_ctlcluster "$VER" main status >/dev/null 2>&1; then
  pg_ctlcluster "$VER" main start
  head -1 "/var/lib/postgresql/$VER/main/postmaster.pid" > "$RUN/postgresql.pid" 2>/dev/null || true
fi
for i in $(seq 60); do pg_isready -q -h 127.0.0.1 -p 5432 && break; sleep 0.5; done
psql_su() {
  if [ "$(id -u)" = 0 ]; then runuser -u postgres -- psql -X -q -v ON_ERROR_STOP=1 "$@"
  else sudo -u postgres psql -X -q -v ON_ERROR_STOP=1 "$@"; fi
}
psql_su -d postgres <<SQL
SET client_min_messages = warning;
DO \$\$ BEGIN
  IF NOT EXISTS (SELECT 1 FROM pg_roles WHERE rolname = '$LOGIN') THEN CREATE ROLE "$LOGIN" LOGIN; END IF;
END \$\$;
ALTER ROLE "$LOGIN" LOGIN PASSWORD '$PASSWORD';
DROP DATABASE IF EXISTS $PGDB WITH (FORCE);
CREATE DATABASE $PGDB OWNER "$LOGIN" TEMPLATE template0 ENCODING 'UTF8' LOCALE 'C.UTF-8' LOCALE_PROVIDER icu ICU_LOCALE 'fr-CA';
SQL
psql_su -d "$PGDB" -f "$HERE/setup.sql"

# the TDS listener
if [ -f "$RUN/sqlserver.pid" ] && kill -0 "$(cat "$RUN/sqlserver.pid")" 2>/dev/null; then
  kill "$(cat "$RUN/sqlserver.pid")"; sleep 1
fi
nohup mono "$EXE" "$PORT" 127.0.0.1 5432 "$PGDB" >>"$RUN/sqlserver.log" 2>&1 &
echo $! > "$RUN/sqlserver.pid"
for i in $(seq 60); do (exec 3<>"/dev/tcp/127.0.0.1/$PORT") 2>/dev/null && break; sleep 0.5; done
kill -0 "$(cat "$RUN/sqlserver.pid")" 2>/dev/null && (exec 3<>"/dev/tcp/127.0.0.1/$PORT") 2>/dev/null || { echo "SQL Server stand-in did not start, see $RUN/sqlserver.log" >&2; exit 1; }

# schema and data scripts, each into the catalog its first line names
shopt -s nullglob
for f in "$ROOT"/002_SES/sql/*.sql; do
  CAT="$(head -1 "$f" | sed -n 's/^--[[:space:]]*catalog:[[:space:]]*\([A-Za-z0-9_]*\).*/\1/ip')"
  [ -n "$CAT" ] || { echo "$f: first line must be '-- catalog: <name>'" >&2; exit 1; }
  mono "$EXE" load "127.0.0.1,$PORT" "$CAT" "$LOGIN" "$PASSWORD" "$f"
done
echo "SQL Server stand-in ready on 127.0.0.1,$PORT (log $RUN/sqlserver.log)"
