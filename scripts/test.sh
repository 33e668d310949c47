#!/usr/bin/env bash
# Builds the solution, starts what the tests need (scripts/start.sh deps on a fresh database, then the test site), runs every test under Mono,
# and ends with the line "N passed, N failed".
set -u
cd "$(dirname "$0")/.."
export MONO_IOMAP=all
dotnet build Lanmetec.slnx -nologo -v q -clp:ErrorsOnly || { echo "0 passed, 1 failed"; exit 1; }
DB_FRESH=1 bash scripts/start.sh deps || { echo "0 passed, 1 failed"; exit 1; }
SITE_TEST=1 bash scripts/site.sh start || { echo "0 passed, 1 failed"; exit 1; }
source scripts/service-settings.sh
runner=$(ls ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe)
mkdir -p .run
mono "$runner" tests/Lanmetec.Tests/bin/Debug/Lanmetec.Tests.dll -noshadow -parallel none -xml .run/results.xml "$@"
rc=$?
if [ -f .run/results.xml ]; then
  passed=$(grep -o 'passed="[0-9]*"' .run/results.xml | head -1 | tr -dc 0-9)
  failed=$(grep -o 'failed="[0-9]*"' .run/results.xml | head -1 | tr -dc 0-9)
  echo "${passed:-0} passed, ${failed:-0} failed"
else
  echo "0 passed, 1 failed"; rc=1
fi
exit $rc
