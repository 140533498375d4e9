#!/usr/bin/env bash
# Installs what is missing (Debian's mono-complete, xvfb, mariadb-server), builds everything,
# starts the test database and runs the tests under Mono inside a virtual X display.
set -euo pipefail
cd "$(dirname "$0")"
need=()
for pkg in mono-complete xvfb xauth mariadb-server; do dpkg -s "$pkg" >/dev/null 2>&1 || need+=("$pkg"); done
if [ ${#need[@]} -gt 0 ]; then
  apt-get update -qq
  DEBIAN_FRONTEND=noninteractive apt-get install -y -qq "${need[@]}" >/dev/null
fi
dotnet build tests/GalbeDex.Tests -nologo -v q
bash stubs/mariadb.sh
cd tests/GalbeDex.Tests/bin/Debug/net48
set +e
xvfb-run -a mono xunit.console.exe GalbeDex.Tests.dll -noappdomain -parallel none | tee test-output.txt
rc=${PIPESTATUS[0]}
set -e
summary=$(grep -E 'Total: [0-9]+, Errors: [0-9]+, Failed: [0-9]+, Skipped: [0-9]+' test-output.txt | tail -1)
if [ -n "$summary" ]; then
  read -r total errors failed skipped < <(echo "$summary" | sed -E 's/.*Total: ([0-9]+), Errors: ([0-9]+), Failed: ([0-9]+), Skipped: ([0-9]+).*/\1 \2 \3 \4/')
  echo "$((total - errors - failed - skipped)) passed, $((errors + failed)) failed, $skipped skipped"
fi
exit "$rc"
