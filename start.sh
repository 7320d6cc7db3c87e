#!/usr/bin/env bash
# Starts the updater on this machine: builds it and the stand-in Global Access (stubs/GlobalAccess),
# packs that into LastedVersionFiles.zip, serves it on 127.0.0.1 and points UpdateLink at it.
# Usage: ./start.sh <install folder>   (PORT sets the server's port, 8765 by default)
set -e
cd "$(dirname "$0")"
install=$(realpath -m "$1")
port=${PORT:-8765}
dotnet build -nologo -v q stubs/GlobalAccess/GlobalAccess.vbproj
dotnet build -nologo -v q src/Updater.vbproj
mkdir -p run/www
(cd "stubs/GlobalAccess/bin/Debug/net48" && python3 -m zipfile -c "$OLDPWD/run/www/LastedVersionFiles.zip" "Global Access.exe")
python3 -m http.server "$port" --bind 127.0.0.1 -d run/www >/dev/null 2>&1 &
server=$!
trap 'kill $server' EXIT
sleep 1
sed -i "s|\(key=\"UpdateLink\" value=\"\)[^\"]*|\1http://127.0.0.1:$port/LastedVersionFiles.zip|" src/bin/Debug/net48/Updater.exe.config
cd run
[ -n "$DISPLAY" ] || x="xvfb-run -a"
$x env MONO_IOMAP=all mono ../src/bin/Debug/net48/Updater.exe "$install"
