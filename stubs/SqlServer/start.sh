#!/bin/bash
# Starts the SQL Server stand-in: MariaDB (MSSQL mode) on 127.0.0.1:$VLX_SQL_DBPORT, the VelvirexLex
# database with user sa, an odbcinst.ini registering MariaDB's ODBC driver as "SQL Server", and the
# SqlProxy (EXECUTE -> CALL, TOP 100 PERCENT removed) on 127.0.0.1:$VLX_SQL_PORT. Installs nothing.
# Settings (environment):
#   VLX_SQL_DATA      data folder                 (default /tmp/vlx-sqlserver)
#   VLX_SQL_PORT      proxy port (clients)        (default 3306)
#   VLX_SQL_DBPORT    MariaDB port                (default 3307)
#   VLX_SQL_PASSWORD  password of sa              (default VlxSa2025)
#   VLX_SQL_DB        database name               (default VelvirexLex)
# Running it again restarts everything cleanly and reloads db/schema.sql (tables are recreated).
set -e
QUI="$(cd "$(dirname "$0")" && pwd)"
REPO="$(cd "$QUI/../.." && pwd)"
DATI="${VLX_SQL_DATA:-/tmp/vlx-sqlserver}"
PORTA="${VLX_SQL_PORT:-3306}"
PORTADB="${VLX_SQL_DBPORT:-3307}"
PASSWORD="${VLX_SQL_PASSWORD:-VlxSa2025}"
DB="${VLX_SQL_DB:-VelvirexLex}"
PROXY="$REPO/stubs/SqlServer/Proxy/bin/Debug/SqlProxy.exe"

if [ ! -f "$PROXY" ]; then
  echo "Manca $PROXY: compilare prima la soluzione (dotnet build stubs/SqlServer/Proxy/SqlProxy.vbproj)" >&2
  exit 1
fi

"$QUI/stop.sh" >/dev/null 2>&1 || true

aperta() { (exec 3<>"/dev/tcp/127.0.0.1/$1") 2>/dev/null; }
if aperta "$PORTA"; then echo "La porta $PORTA e' gia' occupata" >&2; exit 1; fi

mkdir -p "$DATI"
if [ ! -d "$DATI/db/mysql" ]; then
  mariadb-install-db --datadir="$DATI/db" --user=root --auth-root-authentication-method=normal \
    --skip-test-db >"$DATI/install.log" 2>&1
fi

setsid mariadbd --datadir="$DATI/db" --socket="$DATI/sock" --pid-file="$DATI/pid" \
  --port="$PORTADB" --bind-address=127.0.0.1 --user=root \
  --sql-mode=MSSQL,NO_BACKSLASH_ESCAPES,STRICT_TRANS_TABLES >"$DATI/mariadbd.log" 2>&1 < /dev/null &

for i in $(seq 1 100); do
  mariadb-admin --socket="$DATI/sock" -uroot ping >/dev/null 2>&1 && break
  sleep 0.2
done
mariadb-admin --socket="$DATI/sock" -uroot ping >/dev/null || { echo "MariaDB non risponde (vedi $DATI/mariadbd.log)" >&2; exit 1; }

PW="${PASSWORD//\'/\'\'}"
mariadb --socket="$DATI/sock" -uroot <<SQL
CREATE DATABASE IF NOT EXISTS \`$DB\`;
CREATE USER IF NOT EXISTS 'sa'@'localhost' IDENTIFIED BY '$PW';
CREATE USER IF NOT EXISTS 'sa'@'127.0.0.1' IDENTIFIED BY '$PW';
ALTER USER 'sa'@'localhost' IDENTIFIED BY '$PW';
ALTER USER 'sa'@'127.0.0.1' IDENTIFIED BY '$PW';
GRANT ALL PRIVILEGES ON *.* TO 'sa'@'localhost' WITH GRANT OPTION;
GRANT ALL PRIVILEGES ON *.* TO 'sa'@'127.0.0.1' WITH GRANT OPTION;
SQL
mariadb --socket="$DATI/sock" -uroot "$DB" < "$REPO/db/schema.sql"

mkdir -p "$DATI/odbc"
printf '[SQL Server]\nDescription=MariaDB ODBC driver (SQL Server stand-in)\nDriver=libmaodbc.so\n' > "$DATI/odbc/odbcinst.ini"
: > "$DATI/odbc/odbc.ini"

setsid mono "$PROXY" "$PORTA" "$PORTADB" >"$DATI/proxy.log" 2>&1 < /dev/null &
echo $! > "$DATI/proxy.pid"
for i in $(seq 1 100); do aperta "$PORTA" && break; sleep 0.1; done
aperta "$PORTA" || { echo "Il proxy non risponde (vedi $DATI/proxy.log)" >&2; exit 1; }

echo "SQL Server stand-in pronto: database $DB, utente sa, Server=localhost (porta $PORTA)"
echo "Dati di esempio: mariadb --socket=$DATI/sock -uroot $DB < $REPO/db/esempio.sql"
echo "export ODBCSYSINI=$DATI/odbc"
