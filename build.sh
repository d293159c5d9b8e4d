#!/bin/sh
# Restores and builds every part and stand-in into bin/ (the installation folder), then runs all
# test projects under Mono (forms need a display: xvfb-run where none is set).
set -e
cd "$(dirname "$0")"
dotnet build ArcSWAT.slnx -nologo -v minimal
export MONO_IOMAP=all
# As the start does: the parts put their scratch grids in TEMP, which Windows always sets.
export TEMP="${TEMP:-/tmp}"
XUNIT=$(ls -d "$HOME"/.nuget/packages/xunit.runner.console/2.9.3/tools/net48 2>/dev/null || ls -d /opt/nuget/packages/xunit.runner.console/2.9.3/tools/net48)
run() {
    if [ -n "$DISPLAY" ]; then "$@"; else xvfb-run -a "$@"; fi
}
for t in $(find . -path ./bin -prune -o -name '*Tests.dll' -path '*/tests/bin/*' -print); do
    run timeout 900 mono "$XUNIT/xunit.console.exe" "$t" -noshadow -parallel none
done
