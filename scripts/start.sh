#!/usr/bin/env bash
# Installs what is missing, builds, and starts the store at http://127.0.0.1:8080/ with the SQL
# Server and Electroneum stand-ins. DATA_DIR (default ./data) keeps the databases between starts.
set -euo pipefail
cd "$(dirname "$0")/.."
ROOT=$(pwd)
DATA_DIR=${DATA_DIR:-$ROOT/data}
need=()
for p in mono-complete mono-fastcgi-server4 nginx-light gss-ntlmssp; do
  dpkg -s "$p" >/dev/null 2>&1 || need+=("$p")
done
if [ ${#need[@]} -gt 0 ]; then
  apt-get update -qq
  DEBIAN_FRONTEND=noninteractive apt-get install -y -qq "${need[@]}" >/dev/null
fi
dotnet build -v q -nologo src/WebApplication3.vbproj
dotnet build -v q -nologo stubs/SqlServer/SqlServer.vbproj -o run/SqlServer
dotnet build -v q -nologo stubs/Electroneum/Electroneum.vbproj -o run/Electroneum
bash scripts/stop.sh
mkdir -p run "$DATA_DIR"
nohup dotnet run/SqlServer/SqlServer.dll "$DATA_DIR" src/App_Data > run/sqlserver.log 2>&1 &
echo $! > run/sqlserver.pid
nohup dotnet run/Electroneum/Electroneum.dll "$DATA_DIR" > run/electroneum.log 2>&1 &
echo $! > run/electroneum.pid
# Windows login for "Integrated Security=True": gss-ntlmssp reads the credentials from this file.
echo "EASYPOS:webstore:webstore" > run/ntlm_user
NTLM_USER_FILE=$ROOT/run/ntlm_user PATH=$ROOT/stubs/vbnc:$PATH MONO_IOMAP=all \
  nohup fastcgi-mono-server4 /applications=/:"$ROOT/src" /socket=tcp:127.0.0.1:9000 > run/fastcgi.log 2>&1 &
echo $! > run/fastcgi.pid
nginx -p "$ROOT/" -c deploy/nginx.conf
for i in $(seq 1 120); do
  case $(curl -s -o /dev/null -w '%{http_code}' http://127.0.0.1:8080/Default.aspx) in 000|502) ;; *) break;; esac
  sleep 1
done
echo "EasyPOS web store: http://127.0.0.1:8080/"
