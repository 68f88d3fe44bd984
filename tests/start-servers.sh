#!/usr/bin/env bash
# Starts the servers the tests use, where installed, and gives each the test login: user pelnera,
# password pelnera, database pelnera. Safe to run again; needs root. mosquitto is started by the
# MQTT tests themselves.
set -u
if command -v pg_ctlcluster >/dev/null 2>&1; then
  v=$(ls /etc/postgresql | sort -n | tail -1)
  pg_ctlcluster "$v" main status >/dev/null 2>&1 || pg_ctlcluster "$v" main start
  psql_() { su postgres -c "psql -tAc \"$1\""; }
  psql_ "SELECT 1 FROM pg_roles WHERE rolname='pelnera'" | grep -q 1 || psql_ "CREATE ROLE pelnera LOGIN PASSWORD 'pelnera'"
  psql_ "SELECT 1 FROM pg_database WHERE datname='pelnera'" | grep -q 1 || su postgres -c "createdb -O pelnera pelnera"
fi
if command -v mariadbd >/dev/null 2>&1; then
  # Table names as on Windows, where the code's mixed-case names (Company, company) meet; and
  # collation ids that MySql.Data 6.9 can read (it fails on the NULL ids of newer collations).
  printf '[mysqld]\nlower_case_table_names=1\nold_mode=NO_NULL_COLLATION_IDS\n' > /etc/mysql/mariadb.conf.d/99-pelnera.cnf
  if ! mariadb-admin ping >/dev/null 2>&1; then
    service mariadb start >/dev/null 2>&1 || (mysqld_safe >/dev/null 2>&1 &)
    for i in $(seq 1 60); do mariadb-admin ping >/dev/null 2>&1 && break; sleep 1; done
  fi
  # A server started by the package's install did not read the file above: start it again.
  if [ "$(mariadb -N -e 'SELECT @@lower_case_table_names' 2>/dev/null)" != "1" ]; then
    service mariadb restart >/dev/null 2>&1 || { mariadb-admin shutdown; (mysqld_safe >/dev/null 2>&1 &); }
    for i in $(seq 1 60); do mariadb-admin ping >/dev/null 2>&1 && break; sleep 1; done
  fi
  # MySql.Data 6.9 also breaks the connection on a statement that leaves a note, such as
  # CREATE TABLE IF NOT EXISTS on a table that is there: notes are not recorded.
  mariadb -e "SET GLOBAL old_mode='NO_NULL_COLLATION_IDS'; SET GLOBAL sql_notes=0;
    CREATE DATABASE IF NOT EXISTS pelnera CHARACTER SET utf8mb4;
    CREATE USER IF NOT EXISTS 'pelnera'@'localhost' IDENTIFIED BY 'pelnera';
    CREATE USER IF NOT EXISTS 'pelnera'@'127.0.0.1' IDENTIFIED BY 'pelnera';
    GRANT ALL ON pelnera.* TO 'pelnera'@'localhost'; GRANT ALL ON pelnera.* TO 'pelnera'@'127.0.0.1';"
fi
exit 0
