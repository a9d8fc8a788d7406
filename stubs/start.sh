#!/bin/sh
# Starts the RS server stand-in (data in RSData at the root, on port 8085, tcp) and the Outlook
# stand-in with the add-in, after a build. Usage: stubs/start.sh [folder of .eml mail files]
set -e
root=$(cd "$(dirname "$0")/.." && pwd)
mail=$(cd "${1:-.}" && pwd)
export MONO_IOMAP=all
mkdir -p "$root/RSData"
mono "$root/stubs/RSDBService1/bin/Debug/net48/RSDBService1.exe" 8085 tcp "$root/RSData" > "$root/RSData/server.log" &
server=$!
trap 'kill $server' EXIT
until grep -q "stand-in at" "$root/RSData/server.log"; do sleep 0.2; done
cd "$root/RSOutlook2007/src/bin/Debug/net48"
mono Outlook.exe RSOutlook2007.dll "$mail"
