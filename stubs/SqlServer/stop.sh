#!/bin/bash
# Stops the SQL Server stand-in started by start.sh (the proxy, then MariaDB). Same settings.
DATI="${VLX_SQL_DATA:-/tmp/vlx-sqlserver}"
if [ -f "$DATI/proxy.pid" ]; then
  kill "$(cat "$DATI/proxy.pid")" 2>/dev/null
  rm -f "$DATI/proxy.pid"
fi
if [ -f "$DATI/pid" ]; then
  PID="$(cat "$DATI/pid")"
  kill "$PID" 2>/dev/null
  for i in $(seq 1 100); do kill -0 "$PID" 2>/dev/null || break; sleep 0.1; done
  rm -f "$DATI/pid"
fi
echo "SQL Server stand-in fermato"
