#!/usr/bin/env bash
# Stand-in for the shop's Oracle database: starts this machine's PostgreSQL, creates the role and
# database that src/初期設定.xml names, adds a DUAL view for Oracle's SELECT ... FROM DUAL, loads
# src/schema.sql and a few sample master rows. Running it again starts the database afresh.
set -euo pipefail
cd "$(dirname "$0")/.."
pg_lsclusters -h | grep -q online || pg_ctlcluster "$(ls /etc/postgresql | sort -V | tail -n 1)" main start
runuser -u postgres -- psql -v ON_ERROR_STOP=1 -q <<'SQL'
SET client_min_messages TO WARNING;
DROP DATABASE IF EXISTS h8424ne WITH (FORCE);
DO $$BEGIN IF NOT EXISTS (SELECT FROM pg_roles WHERE rolname = 'h8424ne') THEN CREATE ROLE h8424ne LOGIN PASSWORD 'h8424ne'; END IF; END$$;
CREATE DATABASE h8424ne OWNER h8424ne;
SQL
PGPASSWORD=h8424ne psql -h localhost -U h8424ne -d h8424ne -v ON_ERROR_STOP=1 -q -f src/schema.sql -f - <<'SQL'
CREATE VIEW DUAL AS SELECT 'X'::VARCHAR(1) AS DUMMY;
INSERT INTO SYSTM VALUES (1, 1, 0);
INSERT INTO SNAME VALUES (1, 381, 1, '/tmp/h8424ne/jx');
INSERT INTO TANTO VALUES (1, 1, '山田 太郎', 0, 5);
INSERT INTO SIIRE VALUES (1, 1001, 11, 1), (1, 1002, 22, 2);
INSERT INTO SYOHN VALUES
  (1, 1, 4900000000011, 0, 10, 1, 0, 1, 1, 'A-100', 1, 1, 1, '白', 'M', 1, NULL),
  (1, 1, 4900000000028, 0, 20, 2, 0, 0, 1, 'B-200', 2, 2, 2, '黒', 'L', 2, 1),
  (1, 1, 4900000000035, 20240331, 30, 3, 0, 1, 1, 'C-300', 3, 3, 3, '赤', 'S', 1, NULL);
INSERT INTO TAXMF VALUES (1, 20140401, 8), (1, 20191001, 10), (2, 20191001, 8);
SQL
mkdir -p /tmp/h8424ne/jx
