#!/bin/bash
# Builds the site and serves it at http://127.0.0.1:8080/ until stopped; "./run.sh test" runs the tests against it, then stops.
set -e
cd "$(dirname "$0")"
dotnet build src/App.vbproj
nginx -c "$PWD/nginx.conf"
fastcgi-mono-server4 /applications=/:"$PWD/src" /socket=tcp:127.0.0.1:9000 &
trap 'kill $!; nginx -c "$PWD/nginx.conf" -s stop' EXIT
if [ "$1" = test ]; then dotnet test tests; else wait; fi
