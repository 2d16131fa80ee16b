#!/bin/bash
# Stand-in for the Sage 50 and QQube ODBC data sources: starts a PostgreSQL cluster of its own in
# the folder given (Unix socket only, no TCP), makes the Sage 50 company database (sage50.sql) and
# the QQube database (qqube.sql) with their sample rows, and writes odbc.ini with the DSNs the
# program opens (Sage50, QQubeFinancials) through Debian's PostgreSQL ODBC driver.
# Needs: postgresql, odbc-postgresql, unixodbc. Usage: setup.sh <folder>
# Prints "export ODBCINI=<folder>/odbc.ini"; run as  eval "$(stubs/Odbc/setup.sh /tmp/elvenix-odbc)".
set -e
[ -n "$1" ] || { echo "usage: $0 <folder>" >&2; exit 2; }
here=$(cd "$(dirname "$0")" && pwd)
mkdir -p "$1"; dir=$(cd "$1" && pwd)
bin=$(ls -d /usr/lib/postgresql/*/bin | sort -V | tail -1)
driver=$(ls /usr/lib/*/odbc/psqlodbcw.so | head -1)
[ -x "$bin/initdb" ] && [ -n "$driver" ] || { echo "postgresql and odbc-postgresql are needed" >&2; exit 1; }
# initdb refuses root: as root the cluster belongs to Debian's postgres user
as() { if [ "$(id -u)" = 0 ]; then runuser -u postgres -- "$@"; else "$@"; fi; }
[ -f "$dir/pgdata/PG_VERSION" ] && as "$bin/pg_ctl" -D "$dir/pgdata" -m fast stop >/dev/null 2>&1 || true
rm -rf "$dir/pgdata" "$dir/socket"
mkdir -p "$dir/pgdata" "$dir/socket"
echo postgres > "$dir/pgdata.pw"
[ "$(id -u)" = 0 ] && chown postgres "$dir/pgdata" "$dir/socket" "$dir/pgdata.pw"
chmod 700 "$dir/pgdata"
as "$bin/initdb" -D "$dir/pgdata" -U postgres --pwfile="$dir/pgdata.pw" --auth=scram-sha-256 -E UTF8 --locale=C >/dev/null
rm -f "$dir/pgdata.pw"
as "$bin/pg_ctl" -D "$dir/pgdata" -l "$dir/pgdata/server.log" -w \
   -o "-c listen_addresses='' -c unix_socket_directories='$dir/socket'" start >/dev/null
export PGPASSWORD=postgres PGHOST="$dir/socket" PGUSER=postgres
psql() { "$bin/psql" -q -v ON_ERROR_STOP=1 "$@" >/dev/null; }
psql -d postgres -c "CREATE ROLE sage LOGIN PASSWORD 'sage50'" -c "CREATE ROLE qqube LOGIN PASSWORD 'qqube'" \
     -c "CREATE DATABASE sage50 OWNER sage" -c "CREATE DATABASE qqube OWNER qqube"
psql -d sage50 -c "SET ROLE sage" -f "$here/sage50.sql"
psql -d qqube -c "CREATE EXTENSION citext" -c "SET ROLE qqube" -f "$here/qqube.sql"
# the Sage 50 login supplies user and password (sage / sage50); QQube's DSN carries its own
cat > "$dir/odbc.ini" <<INI
[Sage50]
Driver=$driver
Servername=$dir/socket
Database=sage50
CommLog=0

[QQubeFinancials]
Driver=$driver
Servername=$dir/socket
Database=qqube
Username=qqube
Password=qqube
CommLog=0
INI
# Windows keeps machine DSNs under HKLM\Software\ODBC\ODBC.INI, where Manage Cyteza Source lists
# them; Mono keeps that key as folders under /etc/mono/registry (the folders of keys it opens by
# name in lower case, the DSNs as they are named, since the program only lists them)
reg=/etc/mono/registry/LocalMachine/software/odbc/odbc.ini
rm -rf "$reg/sage50" "$reg/qqubefinancials"
for dsn in Sage50 QQubeFinancials; do
    mkdir -p "$reg/$dsn" 2>/dev/null && echo "<values/>" > "$reg/$dsn/values.xml" || true
done
echo "export ODBCINI=$dir/odbc.ini"
