#!/usr/bin/env bash
# Builds the example site and serves it on http://127.0.0.1:8080/ (image.aspx, report.aspx,
# listings.aspx): starts the SQL Server stand-in, fastcgi-mono-server4 and nginx, all on 127.0.0.1,
# and stops them all when one of them ends or this script is stopped.
set -euo pipefail
site="$(cd "$(dirname "$0")" && pwd)"
dotnet build "$site/../stubs/SqlServer/SqlServer.csproj" -v quiet -nologo
dotnet build "$site/Example.vbproj" -v quiet -nologo
pids=()
trap 'kill "${pids[@]}" 2>/dev/null' EXIT
trap 'exit 1' INT TERM
dotnet "$site/../stubs/SqlServer/bin/Debug/net10.0/SqlServer.dll" sa "Teldavel#Test1" 1433 & pids+=($!)
fastcgi-mono-server4 /applications=/:"$site/" /socket=tcp:127.0.0.1:9000 & pids+=($!)
mkdir -p /tmp/teldavel-example-nginx
nginx -p "$site/" -c nginx.conf & pids+=($!)
wait -n
