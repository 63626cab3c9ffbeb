#!/usr/bin/env bash
# Builds RensaTor and its tests, then runs the tests under Mono (in Xvfb, since some open forms).
# The tests write settings (GetSetting/SaveSetting), so they run with a fresh HOME of their own.
set -eo pipefail
cd "$(dirname "$0")/.."
dotnet build tests/RensaTor.Tests/RensaTor.Tests.vbproj -c Release -nologo -v q -clp:ErrorsOnly
runner="${NUGET_PACKAGES:-$HOME/.nuget/packages}/nunit.consolerunner/3.16.3/tools/nunit3-console.exe"
testhome="$(mktemp -d)"
cd tests/RensaTor.Tests/bin/Release/net48
HOME="$testhome" MONO_IOMAP=all xvfb-run -a mono "$runner" RensaTor.Tests.dll --noresult --noheader
