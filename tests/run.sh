#!/usr/bin/env bash
# Builds everything, starts the stand-ins the tests need, and runs all tests under Mono.
# The tests keep their registry in a folder of their own (MONO_REGISTRY_PATH), not /etc/mono/registry.
set -eu
cd "$(dirname "$0")/.."
dotnet build WIRE.slnx -nologo -v:q
work=$(mktemp -d /tmp/wire-tests.XXXXXX)
export MONO_REGISTRY_PATH=$work/registry MONO_IOMAP=all
packages=$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')
mono "$packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe" tests/WIRE.Tests/bin/Debug/net48/WIRE.Tests.dll "$@"
