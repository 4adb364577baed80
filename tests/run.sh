#!/usr/bin/env bash
# Builds every part (the tests reference both programs and the stand-ins) and runs the tests under
# Mono, one at a time, on the X display that is set (the README starts it under xvfb-run).
# Ends with the line "N passed, N failed".
cd "$(dirname "$0")/.." || exit 2
dotnet build tests/Tests.vbproj -nologo -v q || exit 1
runner=$(find "${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console" -path '*/tools/net48/xunit.console.exe' | sort | tail -n 1)
log=$(mktemp)
mono "$runner" tests/bin/Debug/net48/Tests.dll -parallel none -noshadow "$@" | tee "$log"
rc=${PIPESTATUS[0]}
sed -n 's/.*Total: \([0-9]*\), Errors: \([0-9]*\), Failed: \([0-9]*\), Skipped: \([0-9]*\).*/\1 \2 \3 \4/p' "$log" | tail -n 1 | {
  read -r total errors failed skipped || { total=0; errors=0; failed=0; skipped=0; }
  echo "$((total - errors - failed - skipped)) passed, $((failed + errors)) failed"
}
rm -f "$log"
exit "$rc"
