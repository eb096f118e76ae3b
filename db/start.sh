#!/usr/bin/env bash
# Starts the program's PostgreSQL database: a private cluster in <checkout>/.db, listening on
# 127.0.0.1 at the port of src/App.config's connection strings, with the database and login that
# they name, freshly loaded with db/schema.sql and db/data.sql (if present). Safe to run again:
# a running cluster is kept and the database is made anew. Leaves the server running.
# Loads db/schema.sql, then the report schema files in the order of the list "first" below, then any
# other db/schema_*.sql (name order), then db/data.sql.
set -euo pipefail
here="$(cd "$(dirname "$0")" && pwd)"
root="$(dirname "$here")"
bin=/usr/lib/postgresql/15/bin
cfg="$root/src/App.config"

# Host, port, database, login and password of the first connection string
cs=$(grep -o 'connectionString="[^"]*"' "$cfg" | head -1 | sed 's/^connectionString="//; s/"$//')
field() { echo "$cs" | tr ';' '\n' | grep -i "^$1=" | head -1 | cut -d= -f2-; }
port=$(field Port); dbname=$(field Database); login=$(field Username); pass=$(field Password)
: "${port:?no Port in $cfg}" "${dbname:?no Database in $cfg}" "${login:?no Username in $cfg}"

data="${EB_DB_DIR:-$root/.db}"
# postgres refuses to run as root: then the cluster belongs to the postgres system user
if [ "$(id -u)" = 0 ]; then
  as() { runuser -u postgres -- "$@"; }
  owner=postgres
  # the postgres user must reach the folder; if the checkout is closed to it, use a folder in /tmp
  if ! runuser -u postgres -- test -x "$(dirname "$data")"; then data="/tmp/ensinobasico-db-$port"; fi
else
  as() { "$@"; }
  owner=$(id -un)
fi
mkdir -p "$data"
[ "$(id -u)" = 0 ] && chown "$owner" "$data"
chmod 700 "$data"

if [ ! -f "$data/PG_VERSION" ]; then
  as "$bin/initdb" -D "$data" -U postgres --auth=trust -E UTF8 --locale=C.UTF-8 >/dev/null
fi

if ! as "$bin/pg_ctl" -D "$data" status >/dev/null 2>&1; then
  as "$bin/pg_ctl" -D "$data" -l "$data/server.log" -w -t 60 \
     -o "-c listen_addresses=127.0.0.1 -c port=$port -c unix_socket_directories='$data'" start >/dev/null
fi

export PGOPTIONS="-c client_min_messages=warning"
psql() { as "$bin/psql" -h 127.0.0.1 -p "$port" -U postgres -v ON_ERROR_STOP=1 -q "$@"; }
psql -d postgres <<SQL
DO \$\$ BEGIN
  IF NOT EXISTS (SELECT 1 FROM pg_roles WHERE rolname = '$login') THEN
    CREATE ROLE "$login" LOGIN PASSWORD '$pass';
  END IF;
END \$\$;
DROP DATABASE IF EXISTS "$dbname" WITH (FORCE);
CREATE DATABASE "$dbname" OWNER "$login";
SQL
psql -d "$dbname" -c "ALTER ROLE \"$login\" IN DATABASE \"$dbname\" SET search_path = dbo, public"
first=(schema_regular_eb003_eb099.sql schema_regular_eb100_eb234.sql schema_profissional_p001_p050.sql
       schema_profissional_p051_p135.sql schema_angola_cef_secretaria.sql schema_estatisticas.sql
       schema_certificados_massa.sql)
files=("$here/schema.sql")
for n in "${first[@]}"; do files+=("$here/$n"); done
for f in "$here"/schema_*.sql; do
  [[ " ${first[*]} " == *" $(basename "$f") "* ]] || files+=("$f")
done
files+=("$here/data.sql")
for f in "${files[@]}"; do
  [ -f "$f" ] && as "$bin/psql" -h 127.0.0.1 -p "$port" -U "$login" -d "$dbname" -v ON_ERROR_STOP=1 -q -f - < "$f" >/dev/null
done
echo "database $dbname on 127.0.0.1:$port (cluster $data)"
