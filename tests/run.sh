#!/usr/bin/env bash
# Builds everything, then runs the NUnit tests under Mono against a fresh test database.
# Prints "N passed, N failed" as its last line; exits non-zero when a test or the build fails.
set -euo pipefail
cd "$(dirname "$0")/.."
dotnet build AlreNex.sln -nologo -v q
mariadb -e "DROP DATABASE IF EXISTS omls_test"
out=tests/bin/Debug/net48
runner=$(ls -d ~/.nuget/packages/nunit.consolerunner/3.16.3/tools/nunit3-console.exe)
set +e
MONO_IOMAP=all xvfb-run -a -s "-screen 0 1280x1024x24" mono "$runner" "$out/Tests.dll" --noheader --result=TestResult.xml --work="$out" "$@"
rc=$?
set -e
python3 - <<'PY'
import xml.etree.ElementTree as E
r = E.parse('tests/bin/Debug/net48/TestResult.xml').getroot()
print(f"{r.get('passed')} passed, {r.get('failed')} failed")
PY
exit $rc
