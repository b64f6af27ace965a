#!/usr/bin/env bash
# Builds the program and its tests, then runs the tests under Mono with Xvfb.
set -uo pipefail
cd "$(dirname "$0")/.."
dotnet build tests/ZenroRel.Tests/ZenroRel.Tests.vbproj -nologo -v q || exit 1
dotnet build stubs/Licencias/Licencias.vbproj -nologo -v q -o stubs/Licencias/bin || exit 1
export MONO_IOMAP=all LANG=es_MX.UTF-8 LC_ALL=es_MX.UTF-8
# Files and pages the program opens go to a no-op opener, so no viewer is left behind
export ZENROREL_ABRIR="${ZENROREL_ABRIR:-true}"
export MONO_REGISTRY_PATH="$(mktemp -d)/registro"
runner=$(ls ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe)
xvfb-run -a -s "-screen 0 1280x1024x24" mono "$runner" tests/ZenroRel.Tests/bin/Debug/net48/ZenroRel.Tests.dll -parallel none -noshadow "$@"
