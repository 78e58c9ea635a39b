#!/usr/bin/env bash
# Builds the whole suite and runs every test project under Mono (Xvfb for the ones that make forms).
set -euo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all
dotnet build GalneVanSuite.sln -c Debug -v q -nologo
runner=$(ls ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe)
status=0
for proj in tests/*/*.vbproj; do
  name=$(basename "$proj" .vbproj)
  dll=$(dirname "$proj")/bin/Debug/net48/$name.dll
  echo "== $name"
  xvfb-run -a -s "-screen 0 1280x1024x24" mono "$runner" "$dll" -noshadow -parallel none || status=1
done
exit $status
