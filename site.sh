#!/usr/bin/env bash
# Builds the site, makes the sample database when it is missing and serves src/ on
# http://127.0.0.1:8089 (nginx in front of mono-fastcgi-server4) until stopped.
# "bash site.sh test" runs the tests against it instead, then stops it.
set -eu
cd "$(dirname "$0")"
dotnet build src/App.vbproj
dotnet build stubs/SignIn/SignIn.vbproj
[ -f src/App_Data/cas.db ] || sqlite3 src/App_Data/cas.db < src/App_Data/cas.sql
fastcgi-mono-server4 /applications=/:"$PWD/src" /socket=tcp:127.0.0.1:9089 & fastcgi=$!
nginx -p "$PWD/" -c nginx.conf & web=$!
trap 'kill $fastcgi $web' EXIT
for i in $(seq 60); do curl -sf -o /dev/null http://127.0.0.1:8089/Login.aspx && break; sleep 1; done
if [ "${1:-}" = test ]; then
    dotnet test tests
else
    echo "Serving http://127.0.0.1:8089/Insurance/InsHome.aspx?menu=IN"
    wait
fi
