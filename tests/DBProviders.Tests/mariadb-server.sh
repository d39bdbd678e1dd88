#!/usr/bin/env bash
# A MySQL server for the MySQL tests (DBProviders.Tests, External.Tests, Graph.Tests): MariaDB (Debian package
# mariadb-server) on 127.0.0.1:3306 (the provider takes no port), data in the folder DIR, user wrdb, password wrdb-test.
# Table names are case-insensitive (lower_case_table_names=1), as the MySQL kind expects (MySQL on Windows does so).
#   bash mariadb-server.sh start DIR    (DIR: a new empty folder, e.g. from mktemp -d)
#   bash mariadb-server.sh stop DIR
set -euo pipefail
dir="${2:?usage: $0 start|stop DIR}"
if [ "$1" = stop ]; then
  pid="$(cat "$dir/pid" 2>/dev/null)" || exit 0
  kill "$pid"; while kill -0 "$pid" 2>/dev/null; do sleep 0.2; done
  exit 0
fi
opts=(--no-defaults --datadir="$dir/data" --socket="$dir/sock" --pid-file="$dir/pid" --bind-address=127.0.0.1 --port=3306 --lower-case-table-names=1)
[ "$(id -u)" = 0 ] && opts+=(--user=root)
mariadb-install-db "${opts[@]:0:2}" --auth-root-authentication-method=socket --skip-test-db >/dev/null
mariadbd "${opts[@]}" --log-error="$dir/error.log" 2>>"$dir/error.log" &
for i in $(seq 50); do mariadb-admin --no-defaults --socket="$dir/sock" -u "$(id -un)" ping >/dev/null 2>&1 && break; sleep 0.2; done
mariadb --no-defaults --socket="$dir/sock" -u "$(id -un)" -e \
  "CREATE USER 'wrdb'@'localhost' IDENTIFIED BY 'wrdb-test'; CREATE USER 'wrdb'@'127.0.0.1' IDENTIFIED BY 'wrdb-test';
   GRANT ALL ON *.* TO 'wrdb'@'localhost'; GRANT ALL ON *.* TO 'wrdb'@'127.0.0.1';"
