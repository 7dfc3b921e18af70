#!/usr/bin/env bash
# Builds everything, starts the stand-ins the tests need, and runs all tests under Mono.
# The tests keep their registry in a folder of their own (MONO_REGISTRY_PATH), not /etc/mono/registry.
set -eu
cd "$(dirname "$0")/.."
dotnet build WIRE.slnx -nologo -v:q
work=$(mktemp -d /tmp/wire-tests.XXXXXX)
export MONO_REGISTRY_PATH=$work/registry MONO_IOMAP=all FONTCONFIG_FILE=$PWD/WIRE/Setup/fonts.conf
trap 'kill $(jobs -p) 2>/dev/null' EXIT

mono stubs/WarrantyService/bin/Debug/net48/WarrantyService.exe > "$work/warranty.log" 2>&1 &
mono stubs/ReportServer/bin/Debug/net48/ReportServer.exe > "$work/reportserver.log" 2>&1 &
mono stubs/Telemetry/bin/Debug/net48/Telemetry.exe > "$work/telemetry.log" 2>&1 &
printf 'User nobody\nGroup nogroup\nPort 8899\nListen 127.0.0.1\nLogLevel Info\nBasicAuth wireuser wirepass\n' > "$work/tinyproxy.conf"
tinyproxy -d -c "$work/tinyproxy.conf" > "$work/tinyproxy.log" 2>&1 &
TMPDIR=$work stubs/SqlServer/start.sh 14334
trap 'kill $(jobs -p) $(cat "$work/sqlserver.pid") 2>/dev/null' EXIT
sleep 2

packages=$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')
xvfb-run -a mono "$packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe" tests/WIRE.Tests/bin/Debug/net48/WIRE.Tests.exe "$@"
