#!/usr/bin/env bash
# Builds the whole solution and runs every test project under Mono (in Xvfb when there is no display).
set -euo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all
dotnet build DTM.sln -nologo -v quiet
runner="${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
display=()
[ -n "${DISPLAY:-}" ] || display=(xvfb-run -a -s "-screen 0 1280x1024x24")
"${display[@]}" mono "$runner" \
  001_ha3fd000100/tests/bin/Debug/net48/ha3fd000_1_00.Tests.dll \
  002_PrFuncha45d001/tests/bin/Debug/net48/PrFunc_ha45d001.Tests.dll \
  -parallel none -noshadow
