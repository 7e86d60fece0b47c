#!/usr/bin/env bash
# Stand-in (stubs/) for the shop's Oracle server: a local PostgreSQL on 127.0.0.1 with the
# database and user named in src/INI's settings, loaded with db/schema.sql and stubs/sample.sql.
set -euo pipefail
here=$(cd "$(dirname "$0")/.." && pwd)
conn=$(iconv -f SHIFT_JIS -t UTF-8 "$here/src/INI/SK5020_初期設定.xml" | sed -n 's:.*<Xmlオラクル>\(.*\)</Xmlオラクル>.*:\1:p')
val() { echo "$conn" | tr ';' '\n' | sed -n "s/^$1=//p"; }
db=$(val Database); user=$(val Username); pass=$(val Password)

if ! ls /usr/lib/postgresql/*/bin/postgres >/dev/null 2>&1; then
  apt-get update -q && DEBIAN_FRONTEND=noninteractive apt-get install -y -q postgresql
fi
service postgresql start >/dev/null
for i in $(seq 30); do su postgres -c "psql -qtAc 'select 1'" >/dev/null 2>&1 && break; sleep 1; done

su postgres -c "psql -q -v ON_ERROR_STOP=1" <<SQL
DROP DATABASE IF EXISTS $db WITH (FORCE);
DROP ROLE IF EXISTS $user;
CREATE ROLE $user LOGIN PASSWORD '$pass';
CREATE DATABASE $db OWNER $user ENCODING 'UTF8' TEMPLATE template0;
SQL
export PGPASSWORD=$pass
for f in "$here/db/schema.sql" "$here/stubs/sample.sql"; do
  psql -q -v ON_ERROR_STOP=1 -h 127.0.0.1 -U "$user" -d "$db" -f "$f"
done
echo "db.sh: $db ready on 127.0.0.1"
