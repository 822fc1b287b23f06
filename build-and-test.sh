#!/usr/bin/env bash
# Builds both programs, the stand-ins in stubs/ and the tests, then runs all tests under Mono
# (under xvfb-run where there is no display). The tests use a registry and a licence store of
# their own, and start the SQL Server and service stand-ins themselves and end them when they are done
# (port 1433 must be free).
set -u
cd "$(dirname "$0")"
dotnet build All.slnx -nologo -v quiet || exit 1
runner="$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
export MONO_IOMAP=all BROWSER=true
export MONO_REGISTRY_PATH="$(mktemp -d)" XDG_CONFIG_HOME="$(mktemp -d)"
display() { if [ -n "${DISPLAY:-}" ]; then "$@"; else xvfb-run -a -s "-screen 0 1280x1024x24" "$@"; fi; }
status=0
for tests in 001_AlviRio/tests/bin/Debug/net48/AlviRio.Tests.dll 002_UpdateConfig/tests/bin/Debug/net48/UpdateConfig.Tests.dll; do
    display mono "$runner" "$tests" -nologo -noshadow || status=1
done
exit $status
