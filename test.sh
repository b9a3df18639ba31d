#!/usr/bin/env bash
# Builds and starts the page (start.sh), runs the tests against it, then stops it.
set -euo pipefail
root=$(cd "$(dirname "$0")" && pwd)
"$root/start.sh"
status=0
dotnet test "$root/tests" || status=$?
"$root/start.sh" stop
exit $status
