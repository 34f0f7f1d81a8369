#!/usr/bin/env bash
# Builds TalmeZo and runs its tests under Mono and Xvfb against a local INN server, installing
# whatever this machine is missing first.
set -euo pipefail
cd "$(dirname "$0")/.."

need=""
command -v mono >/dev/null || need="$need mono-complete"
command -v xvfb-run >/dev/null || need="$need xvfb xauth"
command -v gcc >/dev/null || need="$need gcc"
[ -f /usr/include/X11/Xlib.h ] || need="$need libx11-dev"
if [ -n "$need" ]; then
    apt-get update
    DEBIAN_FRONTEND=noninteractive apt-get install -y $need
fi
bash .ci/inn.sh
mkdir -p "/My Documents"

dotnet build tests/TalmeZo.Tests.vbproj
runner="${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
cd tests/bin/Debug/net48
set +e
MONO_IOMAP=all xvfb-run -a mono "$runner" TalmeZo.Tests.dll -noappdomain -parallel none | tee /tmp/talmezo-tests.log
status=${PIPESTATUS[0]}
set -e
sed -n 's/.*Total: \([0-9]*\), Errors: \([0-9]*\), Failed: \([0-9]*\).*/\1 \2 \3/p' /tmp/talmezo-tests.log |
    awk '{ print $1 - $2 - $3 " passed, " $2 + $3 " failed" }'
exit "$status"
