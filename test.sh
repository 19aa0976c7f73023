#!/usr/bin/env bash
# Builds both parts, starts the SQL Server stand-in on 127.0.0.1, runs all the tests under Mono,
# and stops the stand-in again.
set -euo pipefail
cd "$(dirname "$0")"
dotnet build stubs/SqlServer/SqlServer.csproj -v quiet -nologo
dotnet stubs/SqlServer/bin/Debug/net10.0/SqlServer.dll sa "Teldavel#Test1" 1433 &
server=$!
trap 'kill $server' EXIT
until (echo > "/dev/tcp/127.0.0.1/1433") 2>/dev/null; do
  kill -0 $server
  sleep 0.5
done
dotnet test 001_ZalveLio/tests/ZalveLio.Tests.vbproj
dotnet test 002_TeldavelData/tests/Teldavel.Data.Tests.csproj
