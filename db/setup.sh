#!/usr/bin/env bash
# Makes the role mt0907 and the databases mt0907 (schema and sample data) and mt0907_test (schema), anew.
set -euo pipefail
cd "$(dirname "$0")"
su postgres -c "psql -q" <<'SQL'
DROP DATABASE IF EXISTS mt0907;
DROP DATABASE IF EXISTS mt0907_test;
DROP ROLE IF EXISTS mt0907;
CREATE ROLE mt0907 LOGIN PASSWORD 'mt0907';
CREATE DATABASE mt0907 OWNER mt0907;
CREATE DATABASE mt0907_test OWNER mt0907;
SQL
export PGPASSWORD=mt0907
psql -q -h localhost -U mt0907 -d mt0907 -v ON_ERROR_STOP=1 -f MT0907.sql -f sample.sql
psql -q -h localhost -U mt0907 -d mt0907_test -v ON_ERROR_STOP=1 -f MT0907.sql
