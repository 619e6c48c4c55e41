#!/usr/bin/env bash
# Builds the page and serves src/ with fastcgi-mono-server4 behind nginx on 127.0.0.1:8080.
# Run setup.sh once first. Running it again restarts both servers.
set -euo pipefail
cd "$(dirname "$0")"
dotnet build -nologo -v q src/App.vbproj
pkill -f "applications=/:$PWD/src/" || true
[ ! -f nginx.pid ] || nginx -p "$PWD/" -c nginx.conf -s stop || true
nohup fastcgi-mono-server4 /applications=/:"$PWD/src/" /socket=tcp:127.0.0.1:9000 >fastcgi.log 2>&1 &
sleep 1
nginx -p "$PWD/" -c nginx.conf
echo "http://127.0.0.1:8080/entity.aspx?entitynum=7&mslink=101,102&mapid=1"
