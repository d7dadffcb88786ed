#!/usr/bin/env bash
# Installs, builds and serves the page at http://127.0.0.1:8080/admin/passwords/bulkpermissions.aspx until Ctrl-C.
set -euo pipefail
cd "$(dirname "$0")"
scripts/build.sh
exec scripts/serve.sh src 8080
