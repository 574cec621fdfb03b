#!/usr/bin/env bash
# Starts PostgreSQL 15 and creates the databases that the OLE DB stand-in (stubs/OleDb) maps the code's catalogs
# (and Access files) to: schema.sql beside this script goes into each ERP database, firmen.sql into pelvetormain (the
# company directory PelvetorMain.mdb), stubs/Projektcontrolling/schema.sql into projektcontrolling,
# stubs/Pelvetor_Auswertung/schema.sql into pelvetor_auswertung.
#   bash 005_CALTEZO/db/setup.sh             creates what is missing: pelvetor, pelvetormain, caltezo, projektcontrolling,
#                                            pelvetor_auswertung
#   bash 005_CALTEZO/db/setup.sh NAME ...    creates these databases afresh (names are lower-cased, as the stand-in does)
# Settings, the same the stand-in reads (defaults in brackets): PGHOST [localhost], PGPORT [5432], PGUSER [pelvetor],
# PGPASSWORD [pelvetor]. The server runs on this machine; run the script as root (or as postgres) after
# `apt-get install postgresql`. It creates and starts a cluster of version 15 on PGPORT if there is none.
set -euo pipefail
export PGHOST=${PGHOST:-localhost} PGPORT=${PGPORT:-5432} PGUSER=${PGUSER:-pelvetor} PGPASSWORD=${PGPASSWORD:-pelvetor}
hier=$(cd "$(dirname "$0")" && pwd)
repo=$(cd "$hier/../.." && pwd)
export PGOPTIONS='-c client_min_messages=warning'

# psql as the server's superuser over the local socket
admin() {
  if [ "$(id -u)" = 0 ]; then runuser -u postgres -- psql -h /var/run/postgresql -p "$PGPORT" -U postgres -X -q -v ON_ERROR_STOP=1 "$@"
  else psql -h /var/run/postgresql -p "$PGPORT" -U postgres -X -q -v ON_ERROR_STOP=1 "$@"; fi
}

cluster=$(pg_lsclusters -h | awk -v p="$PGPORT" '$1 == 15 && $3 == p {print $2; exit}')
if [ -z "$cluster" ]; then
  cluster=main
  pg_lsclusters -h | awk '$1 == 15 {print $2}' | grep -qx main && cluster=pelvetor
  pg_createcluster 15 "$cluster" -p "$PGPORT" >/dev/null
fi
pg_lsclusters -h | awk -v c="$cluster" '$1 == 15 && $2 == c {print $4}' | grep -q online || pg_ctlcluster 15 "$cluster" start
for _ in $(seq 30); do pg_isready -q -h /var/run/postgresql -p "$PGPORT" && break; sleep 1; done

admin -c "DO \$\$ BEGIN
  IF NOT EXISTS (SELECT FROM pg_roles WHERE rolname = '$PGUSER') THEN CREATE ROLE \"$PGUSER\" LOGIN; END IF;
END \$\$; ALTER ROLE \"$PGUSER\" PASSWORD '$PGPASSWORD'"

anlegen() {
  local db=${1,,} schema=$hier/schema.sql
  [ "$db" = pelvetormain ] && schema=$hier/firmen.sql
  [ "$db" = projektcontrolling ] && schema=$repo/stubs/Projektcontrolling/schema.sql
  [ "$db" = pelvetor_auswertung ] && schema=$repo/stubs/Pelvetor_Auswertung/schema.sql
  admin -c "DROP DATABASE IF EXISTS \"$db\" WITH (FORCE)"
  admin -c "CREATE DATABASE \"$db\" OWNER \"$PGUSER\" TEMPLATE template0 ENCODING 'UTF8' LOCALE 'C.UTF-8' LOCALE_PROVIDER icu ICU_LOCALE 'de-AT'"
  # db.dbo.table reaches other databases through postgres_fdw (the stand-in imports them as schemas)
  admin -d "$db" -c "CREATE EXTENSION postgres_fdw; GRANT USAGE ON FOREIGN DATA WRAPPER postgres_fdw TO \"$PGUSER\""
  if [ -f "$schema" ]; then psql -d "$db" -X -q -v ON_ERROR_STOP=1 -f "$schema" >/dev/null
  else echo "setup.sh: $schema fehlt, $db bleibt leer" >&2; fi
}

if [ $# -gt 0 ]; then
  for db in "$@"; do anlegen "$db"; done
else
  for db in pelvetor pelvetormain caltezo projektcontrolling pelvetor_auswertung; do
    admin -tAc "SELECT 1 FROM pg_database WHERE datname = '$db'" | grep -q 1 || anlegen "$db"
  done
fi
