#!/bin/sh
# Starts cncCAM with the browser stand-in (browser.sh) under the help page's URL in a temporary
# folder on PATH, so that Справка reaches it. Build first: dotnet build src
here=$(cd "$(dirname "$0")" && pwd)
folder=$(mktemp -d)
mkdir -p "$folder/http:/cnc-help.example/programmy"
cp "$here/browser.sh" "$folder/http:/cnc-help.example/programmy/cnccam"
chmod +x "$folder/http:/cnc-help.example/programmy/cnccam"
PATH="$folder:$PATH" MONO_IOMAP=all mono "$here/../src/bin/Debug/net48/cncCAM.exe" "$@"
rm -rf "$folder"
