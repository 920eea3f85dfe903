#!/usr/bin/env bash
# Builds the solution and runs every test under Mono (under Xvfb when there is no display).
# Its last line reads "N passed, N failed"; it exits non-zero when the build or any test fails.
set -uo pipefail
cd "$(dirname "$0")/.."
dotnet build USB3Debugger.sln -nologo -v q || { echo "0 passed, 1 failed"; exit 1; }
# The runner is copied beside the program, so that the program finds the files it keeps beside its
# executable (CyBootProgrammer.img, the install scripts) as it does when started itself.
out=tests/bin/Debug/net48
cp ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/* "$out"/
# LC_ALL=C: Mono's Encoding.Default is then a single-byte encoding, as on Windows.
export MONO_IOMAP=all LC_ALL=C
cmd=(mono "$out/xunit.console.exe" "$out/USB3Debugger.Tests.dll" -nologo -noshadow -xml tests/bin/results.xml)
if [ -z "${DISPLAY:-}" ]; then cmd=(xvfb-run -a "${cmd[@]}"); fi
rm -f tests/bin/results.xml
"${cmd[@]}"; rc=$?
passed=$(grep -o 'passed="[0-9]*"' tests/bin/results.xml 2>/dev/null | grep -o '[0-9]*' | head -1)
failed=$(grep -o 'failed="[0-9]*"' tests/bin/results.xml 2>/dev/null | grep -o '[0-9]*' | head -1)
echo "${passed:-0} passed, ${failed:-1} failed"
[ "$rc" = 0 ] && [ "${failed:-1}" = 0 ]
