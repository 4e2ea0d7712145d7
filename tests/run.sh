#!/usr/bin/env bash
# The README's test command: installs what is missing, builds everything, starts PostgreSQL and
# the SQL Server stand-in on port 14330 with the tests' own data, and runs all tests under Xvfb.
set -euo pipefail
cd "$(dirname "$0")/.."
missing=$(for p in mono-complete xvfb xauth postgresql; do dpkg -s $p >/dev/null 2>&1 || echo $p; done)
if [ -n "$missing" ]; then
  apt-get update && DEBIAN_FRONTEND=noninteractive apt-get install -y $missing
fi
dotnet build tests/FE401kReporter.Tests.vbproj
dotnet build stubs/TdsServer/TdsServer.vbproj
bash stubs/TdsServer/setup-postgres.sh fe fepass
su postgres -c "dropdb --if-exists fe_test; dropdb --if-exists fe_empty"
bash stubs/TdsServer/setup-postgres.sh fe fepass fe_test fe_empty
PGPASSWORD=fepass psql -q -v ON_ERROR_STOP=1 -h 127.0.0.1 -U fe -d fe_test -f tests/data/fe_data.sql
dotnet stubs/TdsServer/bin/Debug/net10.0/TdsServer.dll 14330 &
server=$!
for i in $(seq 60); do (echo > /dev/tcp/127.0.0.1/14330) 2>/dev/null && break; sleep 0.5; done
work=$(mktemp -d)
trap 'kill $server; rm -rf "$work"' EXIT
runner=${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe
# A home of its own keeps the tests' saved settings apart; the reports land in this folder.
status=0
(cd "$work" && HOME=$work xvfb-run -a mono "$runner" "$OLDPWD/tests/bin/Debug/net48/FE401kReporter.Tests.dll" -parallel none -xml results.xml) || status=$?
grep -o 'passed="[0-9]*" failed="[0-9]*"' "$work/results.xml" | head -1 | sed -E 's/passed="([0-9]+)" failed="([0-9]+)"/\1 passed, \2 failed/'
exit $status
