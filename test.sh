#!/usr/bin/env bash
# Installs what is missing (Debian packages, NuGet restore), builds, starts stubs/Services and
# runs every test under mono and Xvfb; ends with the line "N passed, N failed".
cd "$(dirname "$0")"
missing=$(for p in mono-complete libgdiplus xvfb xauth curl; do dpkg -s $p >/dev/null 2>&1 || echo $p; done)
if [ -n "$missing" ]; then
  apt-get update -qq && DEBIAN_FRONTEND=noninteractive apt-get install -y -qq $missing >/dev/null || exit 1
fi
dotnet build UltimateMapsDownloader.slnx -nologo -v q || exit 1
export MONO_ENV_OPTIONS=-O=-deadce
. stubs/Services/run.sh
export MONO_IOMAP=all http_proxy=$UMD_SERVICES_URL no_proxy=127.0.0.1,localhost
runner=$HOME/.nuget/packages/xunit.runner.console/2.9.3/tools/net48
passed=0; failed=0
for dll in */tests/bin/Debug/net48/*.Tests.dll; do
  # The runner sits beside the tests, so the program finds its files beside "its" exe.
  dir=$(dirname "$dll"); cp -n "$runner"/* "$dir"/
  # Each test assembly starts from a fresh settings folder of its own.
  out=$(cd "$dir" && XDG_CONFIG_HOME=$(mktemp -d) timeout 1200 \
        xvfb-run -a mono xunit.console.exe "$(basename "$dll")" -noshadow -noappdomain 2>&1)
  echo "$out"
  summary=$(echo "$out" | grep -oE "Total: [0-9]+, Errors: [0-9]+, Failed: [0-9]+" | tail -1)
  if [ -z "$summary" ]; then failed=$((failed + 1)); continue; fi
  read -r total errors fails <<< "$(echo "$summary" | grep -oE "[0-9]+" | tr '\n' ' ')"
  passed=$((passed + total - fails)); failed=$((failed + errors + fails))
done
echo "$passed passed, $failed failed"
[ "$failed" -eq 0 ]
