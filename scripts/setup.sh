#!/bin/bash
# Installs what the program, its stand-ins and its tests need from Debian's packages, then builds
# them all (Release) with the .NET SDK. Sourced by scripts/start.sh and tests/run.sh.
set -e
cd "$(dirname "${BASH_SOURCE[0]}")/.."
packages="mono-devel libmono-system-windows-forms4.0-cil libmono-system-drawing4.0-cil libgdiplus xvfb xauth socat gcc fonts-wqy-microhei"
missing=$(for p in $packages; do dpkg -s "$p" >/dev/null 2>&1 || echo "$p"; done)
if [ -n "$missing" ]; then
    apt-get update -qq
    DEBIAN_FRONTEND=noninteractive apt-get install -y -qq --no-install-recommends $missing >/dev/null
fi
dotnet build src/BasicDemo.vbproj -c Release -nologo -v q
dotnet build stubs/StageController/StageController.vbproj -c Release -nologo -v q
export MONO_IOMAP=all
