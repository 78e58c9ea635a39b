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
  # -noappdomain: under Mono, unloading the tests' AppDomain can leave the runner spinning after the
  # last test; the timeout stops a project that hangs all the same.
  timeout 1200 xvfb-run -a -s "-screen 0 1280x1024x24" mono "$runner" "$dll" -noshadow -parallel none -noappdomain || status=1
done
exit $status
