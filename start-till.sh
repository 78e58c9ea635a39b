#!/usr/bin/env bash
# Starts the SQL Server stand-in and the till program (GalneVan) on it; under Xvfb when there is no display.
# A settings file is made from GalneVan/settings.example.xml when the till has none.
set -euo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all
# No sound card: ALSA's default output goes to its null plugin, so each sound cue ends.
if ! grep -qs '^ *[0-9]' /proc/asound/cards; then export ALSA_CONFIG_PATH="${ALSA_CONFIG_PATH:-$PWD/alsa-null.conf}"; fi
dotnet build GalneVan/src/GalneVan.vbproj -v q -nologo
dotnet build stubs/SqlServer/SqlServer.vbproj -v q -nologo
mono stubs/SqlServer/bin/Debug/net48/SqlServer.exe --port 14331 --data "${GALNEVAN_SQL_DATA:-/var/tmp/galnevan-sql}" &
sql=$!
trap 'kill $sql' EXIT
settings="/usr/share/Valtatia/Plant Control System"
if [ ! -f "$settings/settings.xml" ]; then
  mkdir -p "$settings"
  cp GalneVan/settings.example.xml "$settings/settings.xml"
fi
run=(mono GalneVan/src/bin/Debug/net48/GalneVan.exe "$@")
if [ -z "${DISPLAY:-}" ]; then xvfb-run -a -s "-screen 0 1280x1024x24" "${run[@]}"; else "${run[@]}"; fi
