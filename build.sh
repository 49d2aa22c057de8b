#!/usr/bin/env bash
# Builds both parts, the library's example and the tests, then runs every test with xunit under
# Mono: the screensaver's tests with a HOME of their own (its settings store) and, when there is
# no display, under Xvfb.
set -euo pipefail
cd "$(dirname "$0")"
for project in 001_EvvoDor/src 001_EvvoDor/example 001_EvvoDor/tests 002_ZalneRa/src 002_ZalneRa/tests; do
  dotnet build -nologo -v q "$project"
done
runner="${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
mono "$runner" 001_EvvoDor/tests/bin/Debug/net48/Interop.EvvoDor.Tests.dll -noshadow
display=()
[ -n "${DISPLAY:-}" ] || display=(xvfb-run -a)
HOME="$(mktemp -d)" MONO_IOMAP=all "${display[@]}" mono "$runner" 002_ZalneRa/tests/bin/Debug/net48/ZalneRa.Tests.dll -noshadow
