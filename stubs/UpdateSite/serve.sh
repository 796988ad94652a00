#!/usr/bin/env bash
# Stand-in for the support site the program checks for updates: serves this folder (update/UpdateInfo.xml and the
# files it lists) on localhost:8631, the address of the UpdateInfoFileUrls resource, in the background.
# Usage: bash stubs/UpdateSite/serve.sh   (prints the server's process id; stop it with kill <id>)
cd "$(dirname "$0")"
python3 -m http.server --bind 127.0.0.1 8631 --directory . >/dev/null 2>&1 &
echo $!
