#!/usr/bin/env bash
# Installs what is missing (Debian and NuGet packages), builds the program, its stand-ins and the
# tests, and runs the tests under a virtual display. The exit code is the number of failures.
set -euo pipefail
cd "$(dirname "$0")"

need=(mono-runtime libmono-system-windows-forms4.0-cil libmono-system-runtime4.0-cil
      xvfb xauth gcc libfontconfig1-dev fonts-wqy-zenhei)
missing=()
for p in "${need[@]}"; do dpkg -s "$p" >/dev/null 2>&1 || missing+=("$p"); done
if [ ${#missing[@]} -gt 0 ]; then
    apt-get update -qq
    DEBIAN_FRONTEND=noninteractive apt-get install -y -qq "${missing[@]}" >/dev/null
fi

dotnet build tests/LanreNex.Tests.vbproj -v q -nologo
packages=$(dotnet nuget locals global-packages --list | sed 's/^global-packages: //')
export MONO_IOMAP=all
timeout 900 xvfb-run -a mono "$packages/nunit.consolerunner/3.16.3/tools/nunit3-console.exe" \
    tests/bin/Debug/net48/LanreNex.Tests.dll --inprocess --noresult
