#!/usr/bin/env bash
# Builds everything, then runs the NUnit tests under Mono (and Xvfb, for the forms) against a fresh
# test database. Prints "N passed, N failed" as its last line; exits non-zero when the build fails,
# a test fails or no result was written.
set -euo pipefail
cd "$(dirname "$0")/.."
dotnet build AlreNex.sln -nologo -v q
mariadb -e "DROP DATABASE IF EXISTS omls_test"
out=tests/bin/Debug/net48
runner=$(ls -d ~/.nuget/packages/nunit.consolerunner/3.16.3/tools/nunit3-console.exe)
# The runner's own exit code is not used: Mono may crash while the test process shuts down, after
# the result file is written. The result file decides; a run that Mono aborted or that hung before
# it counted the tests is stopped after 20 minutes and run once more.
for try in 1 2; do
    rm -f "$out/TestResult.xml"
    MONO_IOMAP=all timeout -k 10 1200 xvfb-run -a -s "-screen 0 1280x1024x24" mono "$runner" "$out/Tests.dll" --noheader --result=TestResult.xml --work="$out" "$@" || true
    grep -q 'total="[1-9]' "$out/TestResult.xml" 2>/dev/null && break
    mariadb -e "DROP DATABASE IF EXISTS omls_test"
done
python3 - "$out/TestResult.xml" <<'PY'
import sys, xml.etree.ElementTree as E
r = E.parse(sys.argv[1]).getroot()
print(f"{r.get('passed')} passed, {r.get('failed')} failed")
sys.exit(1 if int(r.get('failed')) or not int(r.get('total')) else 0)
PY
