#!/usr/bin/env bash
# Builds the site and starts MariaDB, fastcgi-mono-server4 and nginx on 127.0.0.1; the page is
# http://127.0.0.1:8080/LinkOtherSystemReports/Report_BZB_Redeem.aspx
# ./start.sh            runs until Ctrl+C
# ./start.sh CMD ...    runs CMD once all is up, then stops everything and exits with CMD's code
set -euo pipefail
cd "$(dirname "$0")"
top=$PWD
data=$top/run/db
mkdir -p run/tmp
pids=()
trap 'kill "${pids[@]}" 2>/dev/null || true; wait' EXIT
trap 'exit 130' INT TERM

dotnet build src/App.vbproj -nologo -v q

[ -d "$data/mysql" ] || mariadb-install-db --datadir="$data" --user=root --auth-root-authentication-method=normal >run/db-install.log
mariadbd --datadir="$data" --user=root --socket="$data/sock" --port=3307 --bind-address=127.0.0.1 >run/db.log 2>&1 &
pids+=($!)
for i in $(seq 60); do mariadb-admin --socket="$data/sock" -uroot ping >/dev/null 2>&1 && break; sleep 1; done
mariadb --socket="$data/sock" -uroot <<'SQL'
CREATE DATABASE IF NOT EXISTS bzb CHARACTER SET utf8mb4;
CREATE USER IF NOT EXISTS 'bzb'@'127.0.0.1' IDENTIFIED BY 'bzb';
GRANT ALL ON bzb.* TO 'bzb'@'127.0.0.1';
SQL
mariadb --socket="$data/sock" -uroot bzb <db/schema.sql

PATH=$top/stubs:$PATH MONO_IOMAP=all fastcgi-mono-server4 /applications=/:"$top/src/" /socket=tcp:127.0.0.1:9000 >run/mono.log 2>&1 &
pids+=($!)
nginx -p "$top/" -c conf/nginx.conf -e run/nginx-error.log &
pids+=($!)

url=http://127.0.0.1:8080/LinkOtherSystemReports/Report_BZB_Redeem.aspx
for i in $(seq 120); do curl -sf -o /dev/null "$url" && break; sleep 1; done
echo "Site: $url"
if [ $# -gt 0 ]; then "$@"; else wait; fi
