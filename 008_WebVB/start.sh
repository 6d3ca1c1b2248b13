#!/usr/bin/env bash
# Serves the WebVB page (src/Default.aspx) on http://127.0.0.1:$WEBVB_PORT/ (default 8080):
# Debian's fastcgi-mono-server4 behind nginx, in the network namespace of the stand-ins, after
# `bash stubs/start.sh && dotnet build Backend.slnx`. Packages: mono-fastcgi-server4 nginx.
set -euo pipefail
cd "$(dirname "$0")"
port=${WEBVB_PORT:-8080}
run=/tmp/webvb
mkdir -p $run
pkill -f "fastcgi-mono-server4.*$run" || true
[ -e $run/nginx.pid ] && { kill "$(cat $run/nginx.pid)" 2>/dev/null || true; rm -f $run/nginx.pid; }
sleep 0.5
rm -f $run/fastcgi.sock
sed "s|@RUN@|$run|g; s|@PORT@|$port|g; s|@ROOT@|$PWD/src|g" nginx.conf > $run/nginx.conf
nohup ip netns exec commandes fastcgi-mono-server4 /applications=/:"$PWD/src" /socket=unix:$run/fastcgi.sock \
  > $run/fastcgi.log 2>&1 &
for i in $(seq 300); do [ -S $run/fastcgi.sock ] && break; sleep 0.2; done
chmod 666 $run/fastcgi.sock
ip netns exec commandes nginx -c $run/nginx.conf
