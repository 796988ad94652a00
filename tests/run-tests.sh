#!/usr/bin/env bash
# Builds everything, runs the xunit tests under mono (in Xvfb) and prints 'N passed, N failed'.
set -u
cd "$(dirname "$0")/.."
dotnet build Zalrovan.Mos.sln -nologo -v q -clp:ErrorsOnly || { echo "0 passed, 1 failed"; exit 1; }
out=tests/Zalrovan.Mos.Tests/bin/Debug/net48
gcc tests/host/testhost.c -o "$out/testhost" $(pkg-config --cflags --libs mono-2) || { echo "0 passed, 1 failed"; exit 1; }
export MONO_IOMAP=all MONO_REGISTRY_PATH="$PWD/.registry/tests" HOME="$PWD/.registry/home"
rm -rf "$MONO_REGISTRY_PATH" "$HOME"; mkdir -p "$MONO_REGISTRY_PATH" "$HOME"
# Access 2013 looks installed to the program, as after an install (the stand-in's ProgID and .accdb association).
bash stubs/register-access.sh "$MONO_REGISTRY_PATH"
# The program's exe is made the entry assembly (as when it runs), then the console runner runs the tests.
(cd "$out" && xvfb-run -a ./testhost Zalrovan.Mos.Access2013.exe Zalrovan.Mos.Access2013.My MySettings get_Default \
  runner/xunit.console.exe Zalrovan.Mos.Tests.dll -noshadow -noappdomain -parallel none) | tee /tmp/zalrovan-tests.log
rc=${PIPESTATUS[0]}
line=$(grep -E 'Total: [0-9]+, Errors: [0-9]+, Failed: [0-9]+' /tmp/zalrovan-tests.log | tail -1)
[ -z "$line" ] && { echo "0 passed, 1 failed"; exit 1; }
total=$(sed -E 's/.*Total: ([0-9]+).*/\1/' <<<"$line"); errors=$(sed -E 's/.*Errors: ([0-9]+).*/\1/' <<<"$line")
failed=$(sed -E 's/.*Failed: ([0-9]+).*/\1/' <<<"$line"); skipped=$(sed -E 's/.*Skipped: ([0-9]+).*/\1/' <<<"$line")
echo "$((total - failed - skipped)) passed, $((failed + errors)) failed"
[ "$rc" -eq 0 ] && [ "$failed" -eq 0 ] && [ "$errors" -eq 0 ]
