#!/bin/bash
# The README's test command: installs and builds (build.sh), builds the tests, starts the program on a web root of
# its own (links to src/ with an App_Data and database of its own, so the README's start keeps its database), runs
# the tests under mono against it, stops it and ends with 'N passed, N failed'.
set -e
repo=$(cd "$(dirname "$0")/.." && pwd)
"$repo/build.sh"
dotnet build "$repo/tests/Tests.vbproj" -nologo -v q
work=$(mktemp -d)
mkdir "$work/root"
for entry in "$repo"/src/*; do
    [ "$(basename "$entry")" = App_Data ] || ln -s "$entry" "$work/root/"
done
export PORT=${TEST_PORT:-8090} ROOT="$work/root" RUN="$work/run"
trap '"$repo/start.sh" stop' EXIT
"$repo/start.sh"
export TEST_URL="http://127.0.0.1:$PORT" TEST_DB="$ROOT/App_Data/hospital.db"
set +e
mono "${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe" \
    "$repo/tests/bin/Tests.dll" -noshadow -parallel none | tee "$work/tests.log"
summary=$(grep -o 'Total: [0-9]*, Errors: [0-9]*, Failed: [0-9]*, Skipped: [0-9]*' "$work/tests.log" | tail -1)
read -r total errors failed skipped <<< "$(echo "$summary" | tr -dc '0-9 ' | tr -s ' ')"
failed=$(( ${failed:-1} + ${errors:-0} ))
echo "$(( ${total:-0} - failed - ${skipped:-0} )) passed, $failed failed"
[ "$failed" = 0 ]
