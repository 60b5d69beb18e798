#!/bin/bash
# Builds everything and runs all tests (xunit under mono, in a virtual X display).
set -euo pipefail
cd "$(dirname "$0")"
dotnet build Gistaller.slnx
packages=$(dotnet nuget locals global-packages --list | sed 's/^global-packages: //')
xvfb-run -a env MONO_IOMAP=all mono "$packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe" \
  Gistaller/tests/bin/Debug/net48/Gistaller.Tests.dll \
  GistHelperSharp/tests/bin/Debug/net48/GistHelperSharp.Tests.dll
