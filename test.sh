#!/bin/bash
# Installs what is missing (Mono with WinForms, Xvfb), builds everything and runs the tests under
# Xvfb with the stand-in server as the HTTP proxy; ends with "N passed, N failed".
set -e
cd "$(dirname "$0")"
if ! command -v mono >/dev/null || ! command -v Xvfb >/dev/null || ! command -v python3 >/dev/null; then
    apt-get update -qq && DEBIAN_FRONTEND=noninteractive apt-get install -y -qq mono-devel libmono-system-windows-forms4.0-cil xvfb python3 >/dev/null
fi
dotnet build Launchers.slnx -c Release -v q -nologo
export TEST_WWW=$(mktemp -d)
python3 stubs/server.py "$TEST_WWW" --port 8081 --rate 0 2>/dev/null & server=$!
Xvfb :98 -screen 0 1024x768x24 2>/dev/null & xvfb=$!
trap 'kill $server $xvfb 2>/dev/null' EXIT
sleep 1
export DISPLAY=:98 MONO_IOMAP=all http_proxy=http://127.0.0.1:8081 no_proxy=
runner=$(ls -d ~/.nuget/packages/nunit.consolerunner/3.22.0/tools)
set +e
mono "$runner/nunit3-console.exe" tests/bin/Release/net48/Tests.dll --inprocess --noresult --noheader > test.log 2>&1
rc=$?
grep -vE "^ALSA" test.log | tail -n 40
passed=$(grep -oP "Passed: \K\d+" test.log | head -1); failed=$(grep -oP "Failed: \K\d+" test.log | head -1)
echo "${passed:-0} passed, ${failed:-1} failed"
exit $rc
