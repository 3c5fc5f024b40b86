#!/usr/bin/env bash
# Builds the program, the stand-ins and the tests, then runs every test under Mono inside Xvfb.
# The xunit results land in tests/results.xml and decide the outcome: Mono may still fail while
# finalizing the program's undisposed dialogs as it exits, after the results are written.
set -euo pipefail
cd "$(dirname "$0")/.."
dotnet build tests/drabeZo.Tests.vbproj -nologo -v q
runner="${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe"
rm -f tests/results.xml
MONO_IOMAP=all xvfb-run -a mono "$runner" tests/bin/Debug/net48/drabeZo.Tests.dll -noshadow -noappdomain -parallel none -xml tests/results.xml || true
summary=$(grep -o '<assembly [^>]*' tests/results.xml)
[[ $summary == *' failed="0"'* && $summary == *' errors="0"'* && $summary != *' total="0"'* ]]
