#!/usr/bin/env bash
# Installs what is missing (Debian packages), starts MariaDB, builds and runs the tests under Xvfb.
# The tests replace the example's databases posdb, cmcpms and cmcar with fresh demo data.
set -euo pipefail
cd "$(dirname "$0")"
bash scripts/prepare.sh
dotnet build tests/Tests.vbproj -c Release -v q -nologo
packages=$(dotnet nuget locals global-packages --list | sed 's/^global-packages: //')
# The runner goes beside the tests, so that the library's Log folder is made there.
cp "$packages"/xunit.runner.console/2.9.3/tools/net472/xunit.* tests/bin/Release/net48/
xvfb-run -a mono tests/bin/Release/net48/xunit.console.exe tests/bin/Release/net48/Tests.dll -noappdomain -parallel none "$@"
