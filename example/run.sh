#!/usr/bin/env bash
# Builds the example and runs it with the given arguments; without a display it runs under Xvfb.
set -euo pipefail
cd "$(dirname "$0")/.."
dotnet build example/Example.vbproj -c Release -v q -nologo >/dev/null
exe=example/bin/Release/net48/Example.exe
if [ -n "${DISPLAY:-}" ]; then exec mono "$exe" "$@"; else exec xvfb-run -a mono "$exe" "$@"; fi
