#!/usr/bin/env bash
# Builds PropSection and its tests, then runs the tests under Mono (Xvfb when there is no display).
# Usage: bash tests/run.sh [xunit.console options, e.g. -method "*Demarre*"]
set -euo pipefail
cd "$(dirname "$0")/.."
dotnet build tests/PropSection.Tests/PropSection.Tests.vbproj -nologo -v q -clp:ErrorsOnly
out=tests/PropSection.Tests/bin/Debug/net48
runner=$(ls -d "${NUGET_PACKAGES:-$HOME/.nuget/packages}"/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe)
# The program keeps its files under the user's configuration folder: give the tests their own.
export HOME=$(mktemp -d) XDG_CONFIG_HOME="" MONO_IOMAP=all
if [ -z "${DISPLAY:-}" ]; then
  Xvfb -displayfd 3 -screen 0 1600x1000x24 3>"$HOME/display" 2>/dev/null & xvfb=$!
  trap 'kill $xvfb 2>/dev/null' EXIT
  for i in $(seq 100); do [ -s "$HOME/display" ] && break; sleep 0.1; done
  export DISPLAY=:$(cat "$HOME/display")
fi
set +e
mono "$runner" "$out/PropSection.Tests.dll" -noshadow -parallel none -nologo "$@" | tee "$HOME/xunit.log"
rc=${PIPESTATUS[0]}
set -e
# The plain closing line: N passed, N failed.
awk '/Total: [0-9]+, Errors: [0-9]+, Failed: [0-9]+, Skipped: [0-9]+/ {
  gsub(",", ""); t=$3; er=$5; f=$7; s=$9; print (t-f-s-er) " passed, " (f+er) " failed, " s " skipped" }' "$HOME/xunit.log" | tail -1
exit $rc
