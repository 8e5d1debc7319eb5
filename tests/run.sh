#!/usr/bin/env bash
# Builds the solution, then runs the tests under Mono in a virtual X display with a window
# manager (real focus changes need one), and prints "N passed, N failed".
set -u
cd "$(dirname "$0")/.."
dotnet build AdvancedTextBox.slnx -nologo -v q || exit 1
runner="$(dotnet nuget locals global-packages --list | sed 's/^global-packages: //')nunit.consolerunner/3.22.0/tools/nunit3-console.exe"
xvfb-run -a -s "-screen 0 1280x1024x24" bash -c 'matchbox-window-manager & sleep 1
  mono "$0" tests/bin/Debug/net48/AdvancedTextBox.Tests.dll --inprocess --work=tests/bin "$@"' "$runner" "$@"
rc=$?
total=$(grep -o '<test-run [^>]*' tests/bin/TestResult.xml | grep -o ' passed="[0-9]*"\| failed="[0-9]*"' | tr -dc '0-9 ')
set -- $total
echo "${1:-0} passed, ${2:-0} failed"
exit $rc
