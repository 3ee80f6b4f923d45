#!/usr/bin/env bash
# Builds and starts the site (start.sh), then runs all the tests against it.
set -euo pipefail
cd "$(dirname "$0")"
./start.sh
SITE_URL=http://127.0.0.1:${PORT:-8080} dotnet test tests/Tests.vbproj -nologo
