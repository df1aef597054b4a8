#!/usr/bin/env bash
# Starts stubs/Services (the stand-in for every outside server) unless it already answers at
# UMD_SERVICES_URL (default http://127.0.0.1:8787/). Source it to get UMD_SERVICES_URL exported.
export UMD_SERVICES_URL=${UMD_SERVICES_URL:-http://127.0.0.1:8787/}
here=$(cd "$(dirname "${BASH_SOURCE[0]}")" && pwd)
if ! curl -s -o /dev/null --noproxy '*' "${UMD_SERVICES_URL}maps/ping"; then
  [ -f "$here/bin/Debug/net48/Services.exe" ] || dotnet build "$here/Services.csproj" -nologo -v q
  MONO_ENV_OPTIONS=-O=-deadce nohup mono "$here/bin/Debug/net48/Services.exe" > /tmp/umd-services.log 2>&1 &
  for i in $(seq 1 50); do
    curl -s -o /dev/null --noproxy '*' "${UMD_SERVICES_URL}maps/ping" && break
    sleep 0.2
  done
fi
