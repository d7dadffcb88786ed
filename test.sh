#!/usr/bin/env bash
# Installs, builds and runs the tests; they serve their own copy of the site on their own ports and database.
set -euo pipefail
cd "$(dirname "$0")"
scripts/build.sh
dotnet test tests/Tests.vbproj -nologo
