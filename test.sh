#!/usr/bin/env bash
# Starts the site on 127.0.0.1:$PORT (default 8081), builds the tests and runs them against it
# under Mono, then stops the site.
set -e
root=$(cd "$(dirname "$0")" && pwd)
export PORT=${PORT:-8081} SITE_URL=http://127.0.0.1:${PORT:-8081}/
"$root/start.sh"
trap '"$root/start.sh" stop' EXIT
dotnet build "$root/tests/CakeThatIBaked.Tests.vbproj" -nologo -v q
runner=$(ls ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe)
set +e
mono "$runner" "$root/tests/bin/CakeThatIBaked.Tests.dll" -noshadow "$@" | tee "$root/.run/$PORT/tests.log"
status=${PIPESTATUS[0]}
# The plain closing line: N passed, N failed.
sed -n 's/.*Total: \([0-9]*\), Errors: \([0-9]*\), Failed: \([0-9]*\), Skipped: \([0-9]*\).*/\1 \2 \3 \4/p' "$root/.run/$PORT/tests.log" |
  awk '{print $1 - $2 - $3 - $4 " passed, " $2 + $3 " failed, " $4 " skipped"}'
exit $status
