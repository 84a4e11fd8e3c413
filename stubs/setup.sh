#!/usr/bin/env bash
# Setup for the host stand-in: installs Mono, PostgreSQL and Xvfb, starts PostgreSQL, makes the
# database "rechnungen" and loads the plug-in's schema and the host's tables.
set -e
cd "$(dirname "$0")/.."
if ! command -v mono >/dev/null || ! command -v pg_ctlcluster >/dev/null || ! command -v xvfb-run >/dev/null; then
    apt-get update -q
    DEBIAN_FRONTEND=noninteractive apt-get install -yq mono-complete postgresql xvfb xauth
fi
version=$(ls /usr/lib/postgresql | sort -n | tail -1)
# A machine may come up with the pid and socket files of a server that no longer answers: clear them and start anew.
if ! pg_isready -q; then
    pg_ctlcluster "$version" main stop -m immediate 2>/dev/null || true
    rm -f "/var/lib/postgresql/$version/main/postmaster.pid" /var/run/postgresql/.s.PGSQL.5432*
    pg_ctlcluster "$version" main start
fi
runuser -u postgres -- psql -qc "ALTER USER postgres PASSWORD 'postgres'"
runuser -u postgres -- psql -tAc "SELECT 1 FROM pg_database WHERE datname = 'rechnungen'" | grep -q 1 || runuser -u postgres -- createdb rechnungen
cat core/schema.sql stubs/host.sql | runuser -u postgres -- psql -q -v ON_ERROR_STOP=1 -d rechnungen
