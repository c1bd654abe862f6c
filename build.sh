#!/usr/bin/env bash
# Builds every project of the solution; "./build.sh test" then runs every test project under mono.
set -euo pipefail
cd "$(dirname "$0")"
root=$(pwd)
dotnet build Suite.slnx -c Debug -nologo -v q -clp:ErrorsOnly
make -s -C stubs/kernel32
[ "${1:-}" = "test" ] || exit 0

export MONO_IOMAP=all
runner="${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe"
# The WinForms tests need a display.
if [ -z "${DISPLAY:-}" ]; then
  Xvfb :77 -screen 0 1280x1024x24 >/dev/null 2>&1 &
  xvfb=$!
  export DISPLAY=:77
  sleep 1
fi
# The SQL Server stand-in (stubs/SqlServer) serves the tests that talk to SQL Server, on a fresh data folder.
sqldata=$(mktemp -d)
dotnet stubs/SqlServer/bin/Debug/net10.0/SqlServer.dll --port 14330 --data "$sqldata" >"$sqldata.log" 2>&1 &
sqlserver=$!
trap 'kill $sqlserver 2>/dev/null || true; rm -rf "$sqldata" "$sqldata.log"; kill ${xvfb:-} 2>/dev/null || true' EXIT
export SQLSERVER_PORT=14330
for _ in $(seq 50); do (exec 3<>/dev/tcp/127.0.0.1/14330) 2>/dev/null && break; sleep 0.2; done
passed=0; failed=0; status=0
for proj in $(grep -o 'tests/[^"]*proj' Suite.slnx); do
  name=$(basename "${proj%.*}")
  dll="$root/$(dirname "$proj")/bin/Debug/net48/$name.dll"
  xml="$root/$(dirname "$proj")/bin/results.xml"
  # The runner sits beside the tests, so the programs' "beside the executable" files are the test's own.
  cp -n "$(dirname "$runner")"/* "$(dirname "$dll")/"
  (cd "$(dirname "$dll")" && mono ./xunit.console.exe "$dll" -noshadow -xml "$xml") || status=1
  p=$(grep -o 'passed="[0-9]*"' "$xml" | head -1 | tr -dc 0-9); f=$(grep -o 'failed="[0-9]*"' "$xml" | head -1 | tr -dc 0-9)
  passed=$((passed + ${p:-0})); failed=$((failed + ${f:-0}))
done
echo "$passed passed, $failed failed"
exit $status
