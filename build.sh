#!/bin/bash
# Builds the library, the programs and the tests, then runs every test under Mono and Xvfb.
set -o pipefail
cd "$(dirname "$0")"
dotnet build stubs/Installer/Installer.vbproj -nologo -v q && dotnet build tests/Tests.vbproj -nologo -v q || exit 1
RUNNER=$(ls -d ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe)
cd tests/bin/Debug
# The tests write the registry and the settings: they get a home of their own.
export HOME=$(mktemp -d)
OUT=$(mktemp)
MONO_IOMAP=all xvfb-run -a -s "-screen 0 1280x1024x24" timeout 1800 mono "$RUNNER" Tests.exe -noappdomain -parallel none "$@" 2>&1 | tee "$OUT"
SUMMARY=$(grep -E "Total: [0-9]+, Errors: [0-9]+, Failed: [0-9]+" "$OUT" | tail -1)
TOTAL=$(sed -E 's/.*Total: ([0-9]+).*/\1/' <<<"$SUMMARY"); ERR=$(sed -E 's/.*Errors: ([0-9]+).*/\1/' <<<"$SUMMARY")
FAILED=$(sed -E 's/.*Failed: ([0-9]+).*/\1/' <<<"$SUMMARY"); SKIPPED=$(sed -E 's/.*Skipped: ([0-9]+).*/\1/' <<<"$SUMMARY")
[ -z "$SUMMARY" ] && { echo "0 passed, 1 failed"; exit 1; }
echo "$((TOTAL - FAILED - SKIPPED - ERR)) passed, $((FAILED + ERR)) failed"
# The summary decides: a runner that ends badly before it has no summary and fails above.
[ "$TOTAL" -gt 0 ] && [ "$((FAILED + ERR))" -eq 0 ]
