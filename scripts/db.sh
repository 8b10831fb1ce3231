#!/bin/bash
# Starts the project's own PostgreSQL cluster on 127.0.0.1 (data under the run dir, not the
# system cluster), creates role and database kokuho (password kokuho) afresh and loads
# db/schema.sql, db/NN_*.sql (name order) and db/seed.sql into it.
#   scripts/db.sh          start the cluster (initdb on first use), drop + recreate + load kokuho
#   scripts/db.sh start    start the cluster only (keep the data)
#   scripts/db.sh stop     stop the cluster
# Environment: BRINOVAN_RUN (run dir, default <repo>/run), BRINOVAN_PGPORT (default 5432).
# Works as root (the server runs as the postgres user through runuser) and as a plain user.
set -euo pipefail
ROOT="$(cd "$(dirname "${BASH_SOURCE[0]}")/.." && pwd)"
RUN="${BRINOVAN_RUN:-$ROOT/run}"
PGPORT="${BRINOVAN_PGPORT:-5432}"
PGBIN="$(ls -d /usr/lib/postgresql/*/bin 2>/dev/null | sort -V | tail -1)"
[ -x "$PGBIN/pg_ctl" ] || { echo "db.sh: PostgreSQL server not installed (scripts/install.sh)" >&2; exit 1; }
mkdir -p "$RUN"

if [ "$(id -u)" = 0 ]; then
    as_pg() { runuser -u postgres -- "$@"; }
    # the postgres user must reach the data dir; fall back to /tmp when the run dir is not reachable
    if runuser -u postgres -- test -x "$RUN" 2>/dev/null; then PGDIR="$RUN/pg"
    else PGDIR="/tmp/brinovan-pg-$(printf %s "$ROOT" | md5sum | cut -c1-8)"; fi
else
    as_pg() { "$@"; }
    PGDIR="$RUN/pg"
fi
PGDATA="$PGDIR/data"
SOCK="$PGDIR/sock"
# a Unix socket path may not exceed 107 bytes
[ ${#SOCK} -lt 90 ] || SOCK="/tmp/brinovan-pgsock-$(printf %s "$ROOT" | md5sum | cut -c1-8)"
mkdir -p "$PGDIR" "$SOCK"
[ "$(id -u)" = 0 ] && chown postgres:postgres "$PGDIR" "$SOCK"
echo "$PGDIR" > "$RUN/pgdir"

psql_pg() { as_pg env PGOPTIONS="-c client_min_messages=warning" "$PGBIN/psql" -X -q -v ON_ERROR_STOP=1 -h "$SOCK" -p "$PGPORT" "$@"; }

running() { as_pg "$PGBIN/pg_ctl" -D "$PGDATA" status >/dev/null 2>&1; }

start() {
    if [ ! -s "$PGDATA/PG_VERSION" ]; then
        as_pg "$PGBIN/initdb" -D "$PGDATA" -U postgres -E UTF8 --locale=C.UTF-8 \
            --auth-local=trust --auth-host=scram-sha-256 >"$PGDIR/initdb.log" 2>&1 \
            || { cat "$PGDIR/initdb.log" >&2; exit 1; }
    fi
    if ! running; then
        if (exec 3<>"/dev/tcp/127.0.0.1/$PGPORT") 2>/dev/null; then
            echo "db.sh: 127.0.0.1:$PGPORT is taken by another server (system cluster? pg_ctlcluster 15 main stop), or set BRINOVAN_PGPORT" >&2
            exit 1
        fi
        as_pg "$PGBIN/pg_ctl" -D "$PGDATA" -l "$PGDIR/postgres.log" -w -t 60 \
            -o "-c listen_addresses=127.0.0.1 -c port=$PGPORT -c unix_socket_directories=$SOCK" start >/dev/null
    fi
}

load() {
    psql_pg -U postgres -d postgres <<SQL
DROP DATABASE IF EXISTS kokuho WITH (FORCE);
DO \$\$ BEGIN
  IF NOT EXISTS (SELECT FROM pg_roles WHERE rolname = 'kokuho') THEN CREATE ROLE kokuho LOGIN; END IF;
END \$\$;
ALTER ROLE kokuho LOGIN PASSWORD 'kokuho';
CREATE DATABASE kokuho OWNER kokuho ENCODING 'UTF8' TEMPLATE template0;
ALTER DATABASE kokuho SET datestyle TO 'ISO, YMD';
SQL
    # schema.sql, then the further table files db/NN_*.sql in name order, then seed.sql
    local f
    for f in "$ROOT/db/schema.sql" "$ROOT"/db/[0-9]*.sql "$ROOT/db/seed.sql"; do
        [ -f "$f" ] || continue
        psql_pg -U kokuho -d kokuho < "$f" || { echo "db.sh: loading $f failed" >&2; exit 1; }
    done
}

case "${1:-}" in
    stop) if [ -s "$PGDATA/PG_VERSION" ] && running; then as_pg "$PGBIN/pg_ctl" -D "$PGDATA" -m fast -w stop >/dev/null; fi ;;
    start) start ;;
    "") start; load; echo "database kokuho ready on 127.0.0.1:$PGPORT (data $PGDATA)" ;;
    *) echo "usage: $0 [start|stop]" >&2; exit 2 ;;
esac
