#!/usr/bin/env bash
# Arrête ce que ./start.sh a démarré.
ROOT="$(cd "$(dirname "$0")" && pwd)"
RUN="$ROOT/.run"
[ -f "$RUN/nginx.pid" ] && nginx -c "$RUN/nginx.conf" -s stop 2>/dev/null
for f in "$RUN"/*.pid; do
    [ -f "$f" ] || continue
    [ "$(basename "$f")" = nginx.pid ] && continue
    kill "$(cat "$f")" 2>/dev/null; rm -f "$f"
done
exit 0
