#!/usr/bin/env bash
# Installs what is missing, starts what the tests need, builds everything and runs every test.
set -euo pipefail
cd "$(dirname "$0")"
sudo=$([ "$(id -u)" = 0 ] || echo sudo)
missing=""
for package in mono-complete xvfb socat gcc postgresql; do
  dpkg -s "$package" >/dev/null 2>&1 || missing="$missing $package"
done
if [ -n "$missing" ]; then
  $sudo apt-get update -q
  DEBIAN_FRONTEND=noninteractive $sudo apt-get install -y -q $missing
fi
# PostgreSQL for the renewal program: the user and databases that its App.config and its tests
# name, with the schema loaded.
# A killed server leaves its socket's lock file behind, and the next start refuses it while the
# dead process lingers: when no server answers, that file is stale.
if ! pg_isready -q; then
  $sudo rm -f /var/run/postgresql/.s.PGSQL.*.lock
  pg_lsclusters -h | while read -r version cluster rest; do $sudo pg_ctlcluster "$version" "$cluster" start; done
fi
psql_admin() { $sudo runuser -u postgres -- psql -v ON_ERROR_STOP=1 -qtAc "$1"; }
[ "$(psql_admin "SELECT 1 FROM pg_roles WHERE rolname = 'tozin'")" = 1 ] || psql_admin "CREATE ROLE tozin LOGIN PASSWORD 'tozin'"
for database in tozin tozin_test; do
  [ "$(psql_admin "SELECT 1 FROM pg_database WHERE datname = '$database'")" = 1 ] || psql_admin "CREATE DATABASE $database OWNER tozin"
  PGPASSWORD=tozin PGOPTIONS=--client-min-messages=warning psql -h 127.0.0.1 -U tozin -d "$database" -v ON_ERROR_STOP=1 -q -f 002_WebApplication1TowzinTonage/src/schema.sql
done
gcc -shared -fPIC -O2 -o stubs/ptyioctl.so stubs/ptyioctl.c -ldl
dotnet build Tozin.slnx
xvfb-run -a dotnet test Tozin.slnx --no-build -e LD_PRELOAD="$PWD/stubs/ptyioctl.so"
