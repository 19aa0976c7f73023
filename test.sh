#!/usr/bin/env bash
# Builds both parts and the example site, starts the site with example/start.sh (the SQL Server
# stand-in, fastcgi-mono-server4 and nginx, all on 127.0.0.1), runs all the tests under Mono, and
# stops the site again.
set -euo pipefail
cd "$(dirname "$0")"
example/start.sh &
site=$!
trap 'kill $site' EXIT
for port in 1433 9000 8080; do
  until (echo > "/dev/tcp/127.0.0.1/$port") 2>/dev/null; do
    kill -0 $site
    sleep 0.5
  done
done
dotnet test 001_ZalveLio/tests/ZalveLio.Tests.vbproj
dotnet test 002_TeldavelData/tests/Teldavel.Data.Tests.csproj
