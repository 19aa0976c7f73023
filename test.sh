#!/usr/bin/env bash
# Builds both parts and runs all their tests under Mono.
set -euo pipefail
cd "$(dirname "$0")"
dotnet test 001_ZalveLio/tests/ZalveLio.Tests.vbproj
dotnet test 002_TeldavelData/tests/Teldavel.Data.Tests.csproj
