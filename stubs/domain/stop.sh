#!/bin/bash
# Stops the stand-in domain controller started by start.sh (by its pid file).
PIDF="$(cd "$(dirname "${BASH_SOURCE[0]}")" && pwd)/run/samba.pid"
[ -f "$PIDF" ] || { echo "no hay pid"; exit 0; }
PID="$(cat "$PIDF")"
if kill -0 "$PID" 2>/dev/null; then
  kill "$PID"
  for i in $(seq 1 40); do kill -0 "$PID" 2>/dev/null || break; sleep 0.25; done
  kill -0 "$PID" 2>/dev/null && kill -9 "$PID"
fi
rm -f "$PIDF"; echo "dominio parado"
