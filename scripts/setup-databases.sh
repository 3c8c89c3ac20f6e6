#!/usr/bin/env bash
# Local databases for the ODBC route (Debian, run as root, safe to run again; .ci/run calls it):
# installs unixODBC with the MariaDB and PostgreSQL drivers, registers the MariaDB driver under a
# name containing "MySQL ODBC" (the code's MySQL dialect looks for it), starts MariaDB and
# PostgreSQL on loopback, (re)loads sample-db.sql into database edcsample (user edcuser/edcpass)
# in both, and lists the ODBC drivers in Mono's registry, where the wizards read them
# (HKLM\SOFTWARE\ODBC\ODBCINST.INI\ODBC Drivers).
set -euo pipefail
cd "$(dirname "$0")"
DB=edcsample DBUSER=edcuser DBPASS=edcpass
MYSQL_DRIVER="MySQL ODBC MariaDB Driver"

pkgs=()
for p in unixodbc odbc-mariadb odbc-postgresql mariadb-server mariadb-client postgresql mono-csharp-shell; do
  dpkg-query -W -f '${Status}' "$p" 2>/dev/null | grep -q "ok installed" || pkgs+=("$p")
done
if [ ${#pkgs[@]} -gt 0 ]; then
  apt-get update -qq
  DEBIAN_FRONTEND=noninteractive apt-get install -y -qq "${pkgs[@]}" >/dev/null
fi

# The MariaDB driver again, under the name the code's MySQL branches look for.
if ! odbcinst -q -d -n "$MYSQL_DRIVER" >/dev/null 2>&1; then
  printf '[%s]\nDescription=MariaDB Connector/ODBC (MySQL dialect)\nDriver=libmaodbc.so\n' "$MYSQL_DRIVER" \
    | odbcinst -i -d -r >/dev/null
fi

# MariaDB on 127.0.0.1:3306 (and the socket /run/mysqld/mysqld.sock).
printf '[mysqld]\nbind-address = 127.0.0.1\nport = 3306\n' > /etc/mysql/mariadb.conf.d/99-loopback.cnf
mariadb-admin ping >/dev/null 2>&1 || /etc/init.d/mariadb start >/dev/null
mariadb -u root <<SQL
CREATE DATABASE IF NOT EXISTS $DB;
CREATE USER IF NOT EXISTS '$DBUSER'@'localhost' IDENTIFIED BY '$DBPASS';
CREATE USER IF NOT EXISTS '$DBUSER'@'127.0.0.1' IDENTIFIED BY '$DBPASS';
GRANT ALL ON $DB.* TO '$DBUSER'@'localhost';
GRANT ALL ON $DB.* TO '$DBUSER'@'127.0.0.1';
SQL
mariadb -h 127.0.0.1 -u "$DBUSER" -p"$DBPASS" "$DB" < sample-db.sql

# PostgreSQL on localhost:5432.
ver=$(pg_lsclusters -h | awk '$2 == "main" { print $1; exit }')
if [ -z "$ver" ]; then ver=$(ls /usr/lib/postgresql | sort -V | tail -1); pg_createcluster "$ver" main >/dev/null; fi
pg_conftool "$ver" main set listen_addresses localhost
pg_isready -q -h localhost || pg_ctlcluster "$ver" main start
pgsu() { (cd / && runuser -u postgres -- psql -q -v ON_ERROR_STOP=1 "$@"); }
pgsu -c "DO \$\$ BEGIN IF NOT EXISTS (SELECT FROM pg_roles WHERE rolname = '$DBUSER')
  THEN CREATE ROLE $DBUSER LOGIN PASSWORD '$DBPASS'; END IF; END \$\$;"
[ "$(pgsu -tAc "SELECT 1 FROM pg_database WHERE datname = '$DB'")" = 1 ] || pgsu -c "CREATE DATABASE $DB OWNER $DBUSER"
PGPASSWORD=$DBPASS PGOPTIONS='-c client_min_messages=warning' \
  psql -q -v ON_ERROR_STOP=1 -h localhost -U "$DBUSER" -d "$DB" -f sample-db.sql

# The drivers that work here, each a value "Installed" under HKLM\SOFTWARE\ODBC\ODBCINST.INI\ODBC
# Drivers, the key written anew (Mono keeps HKLM in /etc/mono/registry/LocalMachine). Not listed:
# "PostgreSQL ANSI", which fails under Mono's System.Data.Odbc (it reads text as SQL_C_WCHAR).
csharp -e '
  var path = @"SOFTWARE\ODBC\ODBCINST.INI\ODBC Drivers";
  Microsoft.Win32.Registry.LocalMachine.DeleteSubKeyTree(path, false);
  var key = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(path);
  foreach (var name in new[] { "'"$MYSQL_DRIVER"'", "MariaDB Unicode", "PostgreSQL Unicode" })
    key.SetValue(name, "Installed");
  key.Close();'
echo "databases ready: MariaDB 127.0.0.1:3306 and PostgreSQL localhost:5432, database $DB, user $DBUSER"
