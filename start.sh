#!/usr/bin/env bash
# Starts GarvaLix under Mono beside its stand-ins (see README.md): the song service, reached
# through http_proxy, and the browser, which xdg-open runs through BROWSER.
set -e
cd "$(dirname "$0")"
for project in src/GarvaLix.vbproj stubs/Service/Service.vbproj stubs/Browser/Browser.vbproj; do
    dotnet build -nologo -v q "$project"
done
port=${SERVICE_PORT:-8642}
mono stubs/Service/bin/Debug/net48/Service.exe "$port" &
trap "kill $!" EXIT
export http_proxy=http://127.0.0.1:$port
export BROWSER="mono $PWD/stubs/Browser/bin/Debug/net48/Browser.exe"
export BROWSER_LOG=${BROWSER_LOG:-/tmp/garvalix-browser.log}
if [ -n "$DISPLAY" ]; then
    mono src/bin/Debug/net48/GarvaLix.exe "$@"
else
    xvfb-run -a mono src/bin/Debug/net48/GarvaLix.exe "$@"
fi
