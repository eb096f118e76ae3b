#!/usr/bin/env bash
# Starts the stand-in of the canteen's SIGE server (Sige3Cantina.exe, built with the solution) in the
# background, at the address that the school's setting Sige3WebServiceURL names in the database that
# db/start.sh started, with the meal tickets of senhas.csv beside this script. Leaves it running; a
# server that this script started before is stopped first.
set -euo pipefail
here="$(cd "$(dirname "$0")" && pwd)"
cs=$(grep -o 'connectionString="[^"]*"' "$here/../../src/App.config" | head -1 | sed 's/^connectionString="//; s/"$//')
field() { echo "$cs" | tr ';' '\n' | grep -i "^$1=" | head -1 | cut -d= -f2-; }
url=$(/usr/lib/postgresql/15/bin/psql -h 127.0.0.1 -p "$(field Port)" -U "$(field Username)" -d "$(field Database)" -Atc "SELECT sige3webserviceurl FROM configuracao WHERE fk_escola = 1")
pid="$here/bin/cantina.pid"
[ -f "$pid" ] && kill "$(cat "$pid")" 2>/dev/null && sleep 1
nohup mono "$here/bin/Debug/net48/Sige3Cantina.exe" "$url" "$here/senhas.csv" >"$here/bin/cantina.log" 2>&1 &
echo $! >"$pid"
sleep 2
kill -0 "$(cat "$pid")" 2>/dev/null || { cat "$here/bin/cantina.log"; exit 1; }
cat "$here/bin/cantina.log"
