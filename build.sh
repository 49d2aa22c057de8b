#!/usr/bin/env bash
# Builds both parts, the library's example and the tests, then runs every test with xunit under
# Mono: the screensaver's tests with a HOME of their own (its settings store) and, when there is
# no display, under Xvfb.
set -euo pipefail
cd "$(dirname "$0")"
for project in EvvoDor/src EvvoDor/example EvvoDor/tests ZalneRa/src ZalneRa/tests; do
  dotnet build -nologo -v q "$project"
done
runner="${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
mono "$runner" EvvoDor/tests/bin/Debug/net48/Interop.EvvoDor.Tests.dll -noshadow
display=()
[ -n "${DISPLAY:-}" ] || display=(xvfb-run -a)
HOME="$(mktemp -d)" MONO_IOMAP=all "${display[@]}" mono "$runner" ZalneRa/tests/bin/Debug/net48/ZalneRa.Tests.dll -noshadow
