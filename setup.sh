#!/usr/bin/env bash
# Installs what the page needs, starts PostgreSQL and creates the database of src/web.config with
# its schema. Safe to run again.
set -euo pipefail
cd "$(dirname "$0")"
export DEBIAN_FRONTEND=noninteractive
apt-get update -qq
apt-get install -y -qq mono-devel mono-fastcgi-server4 nginx-light postgresql unixodbc odbc-postgresql >/dev/null
service postgresql start
until pg_isready -q -h localhost; do sleep 1; done
as_postgres() { su postgres -c "psql -qtAX -v ON_ERROR_STOP=1 -c \"$1\""; }
[ "$(as_postgres "select 1 from pg_roles where rolname = 'ais'")" = 1 ] || as_postgres "create role ais login password 'ais'"
[ "$(as_postgres "select 1 from pg_database where datname = 'ais'")" = 1 ] || as_postgres "create database ais owner ais"
PGPASSWORD=ais PGOPTIONS="-c client_min_messages=warning" psql -q -v ON_ERROR_STOP=1 -h localhost -U ais -d ais -f src/App_Data/ais.sql
