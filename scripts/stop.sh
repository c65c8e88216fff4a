#!/usr/bin/env bash
# Stops what scripts/start.sh started.
cd "$(dirname "$0")/.."
[ -f run/nginx.pid ] && nginx -p "$(pwd)/" -c deploy/nginx.conf -s stop 2>/dev/null
for s in fastcgi sqlserver electroneum; do
  [ -f run/$s.pid ] && kill "$(cat run/$s.pid)" 2>/dev/null
  rm -f run/$s.pid
done
sleep 1
exit 0
