#!/usr/bin/env bash
# Starts the site (start.sh: installs, loads the database, builds), builds the tests and runs every test against it.
set -uo pipefail
cd "$(dirname "$0")"
bash start.sh || exit 1
dotnet build tests/Tests.vbproj -nologo -v q || exit 1
runner=${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe
MONO_IOMAP=all mono "$runner" tests/bin/Debug/net48/Tests.dll | tee run/tests.log
rc=${PIPESTATUS[0]}
awk '/Tests  Total:/ { gsub(",", ""); print $3 - $7 - $9 " passed, " $7 " failed" }' run/tests.log
exit $rc
