#!/usr/bin/env bash
# Builds every part of the suite into bin/ and runs the tests under Xvfb with Mono.
# Prints "N passed, N failed" last and exits non-zero when the build or a test fails.
set -uo pipefail
cd "$(dirname "$0")"
dotnet build suite.slnx -nologo -v q || exit 1
home=$(mktemp -d)   # the tests' registry lives under $HOME/.mono/registry
runner=~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe
HOME=$home xvfb-run -a -s "-screen 0 240x320x24" mono "$runner" bin/Tests.dll -noshadow -parallel none | tee "$home/out.txt"
summary=$(grep -o 'Total: [0-9]*, Errors: [0-9]*, Failed: [0-9]*, Skipped: [0-9]*' "$home/out.txt" | tail -1)
read -r total errors failed skipped <<<"$(echo "$summary" | tr -dc '0-9 ' | tr -s ' ')"
rm -rf "$home"
if [ -z "${total:-}" ]; then echo "0 passed, 1 failed"; exit 1; fi
echo "$((total - failed - skipped)) passed, $((failed + errors)) failed"
[ "$((failed + errors))" -eq 0 ]
