#!/usr/bin/env bash
# Installs what is missing from Debian's packages, starts the test database, builds the solution
# and runs every test under Mono; exits non-zero when the build or a test fails.
set -euo pipefail
cd "$(dirname "$0")/.."
missing=()
command -v mono >/dev/null || missing+=(mono-complete)
command -v xvfb-run >/dev/null || missing+=(xvfb)
command -v xauth >/dev/null || missing+=(xauth)
if [ ${#missing[@]} -gt 0 ]; then
  apt-get update -q && DEBIAN_FRONTEND=noninteractive apt-get install -y -q "${missing[@]}"
fi
004_GESDESDatos/db/server.sh start
trap '004_GESDESDatos/db/server.sh stop' EXIT
MONO_IOMAP=all xvfb-run -a dotnet test Backend.slnx
