#!/usr/bin/env bash
# Starts the program as a user does: builds if needed, starts stubs/Services, points the program
# at it and runs the exe with mono (under xvfb-run where there is no display).
cd "$(dirname "$0")"
exe=UltimateMapsDownloader/src/bin/Debug/net48/UltimateMapsDownloader.exe
[ -f "$exe" ] || dotnet build UltimateMapsDownloader.slnx -nologo -v q || exit 1
export MONO_ENV_OPTIONS=-O=-deadce
. stubs/Services/run.sh
export MONO_IOMAP=all http_proxy=$UMD_SERVICES_URL no_proxy=127.0.0.1,localhost
if [ -n "${DISPLAY:-}" ]; then mono "$exe"; else xvfb-run -a mono "$exe"; fi
