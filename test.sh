#!/usr/bin/env bash
# Construit tout, démarre le site et ses stand-ins (./start.sh), lance tous les tests
# (xunit sous mono), puis arrête ce qui a été démarré. Finit par « N passed, N failed ».
set -uo pipefail
ROOT="$(cd "$(dirname "$0")" && pwd)"
cd "$ROOT"
export MONO_IOMAP=all
./build.sh || exit 1
./start.sh || { ./stop.sh; exit 1; }
PKGS=$(dotnet nuget locals global-packages --list | sed 's/^global-packages: *//')
RUNNER=$(ls "$PKGS"/xunit.runner.console/2.9.3/tools/net4*/xunit.console.exe | tail -n 1)
rm -f .run/tests.xml
mono "$RUNNER" tests/SES.Tests/bin/Release/net48/SES.Tests.dll -noshadow -xml .run/tests.xml "$@"
rc=$?
./stop.sh
total=$(grep -o 'total="[0-9]*"' .run/tests.xml 2>/dev/null | head -n 1 | tr -dc 0-9)
failed=$(grep -o 'failed="[0-9]*"' .run/tests.xml 2>/dev/null | head -n 1 | tr -dc 0-9)
skipped=$(grep -o 'skipped="[0-9]*"' .run/tests.xml 2>/dev/null | head -n 1 | tr -dc 0-9)
total=${total:-0}; failed=${failed:-1}; skipped=${skipped:-0}
[ "$total" -gt 0 ] || rc=1
echo "$((total - failed - skipped)) passed, $failed failed"
exit $rc
