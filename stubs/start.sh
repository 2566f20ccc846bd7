#!/usr/bin/env bash
# Start command with the stand-in update server: builds the updater and the stand-ins, lays out an install
# folder (run/install) holding the updater with the WScript.Shell stand-in beside it, serves the update zip
# at the default DownloadURL with a plain static file server on 127.0.0.1, and runs the updater under Mono.
set -e
root=$(cd "$(dirname "$0")/.." && pwd)
run=$root/run
rm -rf "$run" && mkdir -p "$run/install" "$run/server/pkg/data" "$HOME/Desktop"
dotnet build "$root/src" -o "$run/install"
dotnet build "$root/stubs/WScriptShell" -o "$run/install"
dotnet build "$root/stubs/FareScanner" -o "$run/server/pkg"
echo "LHR-JFK 420.00" > "$run/server/pkg/data/fares.txt"
(cd "$run/server/pkg" && python3 -m zipfile -c ../FareScanner.zip FareScanner.exe data)
python3 -m http.server 8080 --bind 127.0.0.1 --directory "$run/server" &
trap "kill $!" EXIT
cd "$run/install"
if [ -n "$DISPLAY" ]; then mono FareScannerUpdateTool.exe; else xvfb-run -a mono FareScannerUpdateTool.exe; fi
