#!/usr/bin/env bash
# スタンドイン: Oracle サーバーの代わりのローカル PostgreSQL。
# PostgreSQL を入れ (なければ)、このマシンで起動し、データベース sk2512 を作って
# src/SQL/SK2512.sql を読み込む。作り直すときは 'stubs/pg_start.sh --reset'。
set -euo pipefail
here=$(cd "$(dirname "$0")/.." && pwd)
if ! ls /usr/lib/postgresql/*/bin/postgres >/dev/null 2>&1; then
  apt-get update -qq && DEBIAN_FRONTEND=noninteractive apt-get install -y -qq postgresql >/dev/null
fi
ver=$(ls /usr/lib/postgresql | sort -n | tail -1)
if ! pg_lsclusters -h | grep -q "^$ver main"; then pg_createcluster "$ver" main >/dev/null; fi
if ! pg_lsclusters -h | grep -q "^$ver main .*online"; then
  rm -f /var/run/postgresql/.s.PGSQL.*  # 止まった前回のサーバーが残したソケットとロック
  pg_ctlcluster "$ver" main start 2>/dev/null || true
fi
for i in $(seq 1 30); do su postgres -c "psql -qAtc 'select 1'" >/dev/null 2>&1 && break; sleep 1; done
psql_su() { su postgres -c "psql -v ON_ERROR_STOP=1 -qAt $*"; }
if [ "${1:-}" = "--reset" ]; then psql_su "-c 'DROP DATABASE IF EXISTS sk2512'"; fi
psql_su "-c \"DO \\\$\\\$BEGIN IF NOT EXISTS (SELECT FROM pg_roles WHERE rolname='sk2512') THEN CREATE ROLE sk2512 LOGIN PASSWORD 'sk2512'; END IF; END\\\$\\\$\""
if [ -z "$(psql_su "-c \"SELECT 1 FROM pg_database WHERE datname='sk2512'\"")" ]; then
  psql_su "-c 'CREATE DATABASE sk2512 OWNER sk2512 ENCODING UTF8 TEMPLATE template0'"
  PGPASSWORD=sk2512 psql -h localhost -U sk2512 -d sk2512 -v ON_ERROR_STOP=1 -q -f "$here/src/SQL/SK2512.sql"
fi
echo "PostgreSQL stand-in ready: database sk2512 on localhost"
