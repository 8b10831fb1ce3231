#!/bin/bash
# Ends what scripts/start.sh started: nginx, fastcgi-mono-server4 (by the pids it recorded)
# and the project's PostgreSQL cluster (scripts/db.sh stop). --web-only leaves the database.
set -uo pipefail
ROOT="$(cd "$(dirname "${BASH_SOURCE[0]}")/.." && pwd)"
RUN="${BRINOVAN_RUN:-$ROOT/run}"
PATH="$PATH:/usr/sbin"   # nginx

stop_pid() {   # pid file, name
    [ -s "$1" ] || return 0
    local pid; pid="$(cat "$1")"
    if kill -0 "$pid" 2>/dev/null; then
        kill "$pid" 2>/dev/null
        for _ in $(seq 1 50); do kill -0 "$pid" 2>/dev/null || break; sleep 0.2; done
        kill -0 "$pid" 2>/dev/null && kill -9 "$pid" 2>/dev/null
    fi
    rm -f "$1"
}

if [ -s "$RUN/nginx.pid" ] && [ -f "$RUN/nginx.conf" ]; then
    nginx -c "$RUN/nginx.conf" -e "$RUN/nginx-error.log" -s quit 2>/dev/null
    for _ in $(seq 1 50); do [ -s "$RUN/nginx.pid" ] || break; sleep 0.2; done
fi
stop_pid "$RUN/nginx.pid"
stop_pid "$RUN/fastcgi.pid"
[ "${1:-}" = "--web-only" ] || "$ROOT/scripts/db.sh" stop
exit 0
