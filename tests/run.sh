#!/usr/bin/env bash
# Builds the program and its tests, then runs the tests under Xvfb with a HOME and a temporary
# folder of their own, so no settings or skins of this machine are touched.
set -euo pipefail
cd "$(dirname "$0")/.."
dotnet build tests/galvorix.Tests.vbproj -nologo -v q
runner="$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
scratch="$(mktemp -d)"
trap 'rm -rf "$scratch"' EXIT
mkdir -p "$scratch/home" "$scratch/tmp"
env -u XDG_CONFIG_HOME -u XDG_DATA_HOME HOME="$scratch/home" TMPDIR="$scratch/tmp" MONO_IOMAP=all \
    xvfb-run -a -s "-screen 0 1280x800x24" mono "$runner" tests/bin/Debug/net48/galvorix.Tests.dll -noshadow -parallel none "$@"
