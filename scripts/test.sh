#!/usr/bin/env bash
# Runs the tests against a new database and a freshly started host, then stops what start.sh started.
set -euo pipefail
top=$(cd "$(dirname "$0")/.." && pwd)
bash "$top/scripts/start.sh"
trap 'bash "$top/scripts/start.sh" stop' EXIT
dotnet test "$top/tests"
