#!/usr/bin/env bash
# Starts the program under the current DISPLAY: MariaDB, the antivirus cloud API stand-in, and the
# Control Center stand-in with the plug-in loaded; once the plug-in has made its properties table,
# its server addresses are pointed at the API stand-in. Run test.sh once first: it installs what is missing.
set -euo pipefail
cd "$(dirname "$0")"
api=http://127.0.0.1:8085
dotnet build stubs/ControlCenter -nologo -v q
dotnet build stubs/VelrarenApi -nologo -v q
bash stubs/mariadb.sh
# The cloud stand-in keeps its companies in .data beside the database, starting from the sample.
[ -f .data/velraren-api.json ] || cp stubs/velraren-api.json .data/velraren-api.json
mono stubs/VelrarenApi/bin/Debug/net48/VelrarenApi.exe .data/velraren-api.json &
api_pid=$!
trap 'kill $api_pid 2>/dev/null' EXIT
mono stubs/ControlCenter/bin/Debug/net48/ControlCenter.exe &
host_pid=$!
db() { mariadb --no-defaults -h127.0.0.1 -ulabtech -plabtech labtech "$@"; }
for _ in $(seq 1 60); do db -e 'SELECT 1 FROM plugin_velraren_properties LIMIT 1' >/dev/null 2>&1 && break; sleep 1; done
db -e "REPLACE INTO plugin_velraren_properties (Name, Value) VALUES ('AuthorizationServer','$api'),('CompanyListServer','$api'),('WebPortalURL','$api'),('UpdateServer','$api');"
wait $host_pid
