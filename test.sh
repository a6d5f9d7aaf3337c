#!/usr/bin/env bash
# Builds and starts the site with the tests' data (tests/data.sql), runs the tests, then stops the servers.
set -euo pipefail
cd "$(dirname "$0")"
trap 'bash start.sh stop' EXIT
bash start.sh tests/data.sql
dotnet test tests/Tests.vbproj
