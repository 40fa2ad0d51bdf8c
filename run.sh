#!/bin/bash
# Builds the site and serves it on loopback with its stand-ins.
#   bash run.sh        web on 8000, update server stand-in on 8001; runs until Ctrl-C
#   bash run.sh test   the same on ports 18000-18003 with a fresh copy of the site, runs the tests and stops
set -e
cd "$(dirname "$0")"
dotnet build src/App.vbproj -nologo -v q
dotnet build stubs/SqlServer/SqlServer.vbproj -nologo -v q
MODE=${1:-start}
BASE=$([ "$MODE" = test ] && echo 18000 || echo 8000)
RUN=$PWD/.run/$MODE ROOT=$PWD/src
rm -rf "$RUN" && mkdir -p "$RUN"
if [ "$MODE" = test ]; then
  # The tests write their own data: a copy of the site whose connection string points at this run's ports.
  cp -r src "$RUN/www" && ROOT=$RUN/www
  rm -f "$ROOT/App_Data/App.db" "$ROOT"/upgrades/*.*
  sed -i "s/127.0.0.1,8003/127.0.0.1,$((BASE + 3))/" "$ROOT/web.config"
fi
sed -e "s|@RUN@|$RUN|g; s|@ROOT@|$ROOT|g; s|@STUBS@|$PWD/stubs|g" \
    -e "s|@WEB@|$BASE|; s|@UPDATES@|$((BASE + 1))|; s|@FASTCGI@|$((BASE + 2))|" nginx.conf > "$RUN/nginx.conf"

trap 'kill $(jobs -p) 2>/dev/null; wait' EXIT
mono stubs/SqlServer/bin/SqlServer.exe $((BASE + 3)) "$ROOT/App_Data/App.db" src/App_Data/schema.sql &
MONO_IOMAP=all fastcgi-mono-server4 /applications=/:"$ROOT" /socket=tcp:127.0.0.1:$((BASE + 2)) > "$RUN/fastcgi.log" 2>&1 &
nginx -c "$RUN/nginx.conf" &
until (exec 3<>/dev/tcp/127.0.0.1/$((BASE + 2))) 2>/dev/null; do sleep 0.5; done

if [ "$MODE" = test ]; then
  SITE_URL=http://127.0.0.1:$BASE SITE_ROOT=$ROOT UPDATE_SERVER=http://127.0.0.1:$((BASE + 1)) \
    dotnet test tests/Tests.vbproj -nologo
else
  echo "Upgrade page: http://127.0.0.1:$BASE/upgrades/Default.aspx (sign in as admin/admin or user/user)"
  echo "Database: $ROOT/App_Data/App.db   Update server stand-in: http://127.0.0.1:$((BASE + 1))"
  wait
fi
