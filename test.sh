#!/bin/bash
# Builds every project in QUAREZO.sln and runs the xunit tests of tests/ under Mono, under Xvfb
# where there is no display. Ends with the line "N passed, N failed".
set -o pipefail
cd "$(dirname "$0")"
dotnet build QUAREZO.sln -nologo -v quiet || { echo "0 passed, 1 failed"; exit 1; }
runner=$(find "${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48" -name xunit.console.exe | head -1)
xvfb=()
[ -z "$DISPLAY" ] && xvfb=(xvfb-run -a -s "-screen 0 1280x1024x24")
passed=0; failed=0; status=0
for dll in tests/VBTests/bin/Debug/net48/VBTests.dll tests/CSTests/bin/Debug/net48/CSTests.dll; do
    # The tests run in their output folder, which holds QUAREZO.DLL and the native stand-ins.
    out=$(cd "$(dirname "$dll")" && MONO_IOMAP=all LD_LIBRARY_PATH=$PWD "${xvfb[@]}" mono "$runner" "$(basename "$dll")" -noshadow -parallel none 2>&1) || status=1
    echo "$out"
    total=$(echo "$out" | grep -o 'Total: [0-9]*' | tail -1 | grep -o '[0-9]*')
    bad=$(echo "$out" | grep -o 'Failed: [0-9]*' | tail -1 | grep -o '[0-9]*')
    errors=$(echo "$out" | grep -o 'Errors: [0-9]*' | tail -1 | grep -o '[0-9]*')
    [ -z "$total" ] && { status=1; errors=1; total=0; bad=0; }
    passed=$((passed + total - bad)); failed=$((failed + bad + errors))
done
[ $failed -gt 0 ] && status=1
echo "$passed passed, $failed failed"
exit $status
