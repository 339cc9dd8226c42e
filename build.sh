#!/bin/bash
# Installs what the page needs (Debian's Mono, mono-fastcgi-server4, nginx and SQLite; the npm packages of
# src/package.json; the NuGet packages of src/App.vbproj) and builds src/bin/App.dll.
set -e
cd "$(dirname "$0")"
packages="mono-runtime mono-fastcgi-server4 nginx libmono-sqlite4.0-cil libsqlite3-0 sqlite3 libmono-system-web-extensions4.0-cil
  libmono-system-web-services4.0-cil ca-certificates-mono curl"
missing=$(for p in $packages; do dpkg -s "$p" >/dev/null 2>&1 || echo "$p"; done)
if [ -n "$missing" ]; then
    apt-get update -q
    DEBIAN_FRONTEND=noninteractive apt-get install -y -q --no-install-recommends $missing
fi
(cd src && npm install --no-audit --no-fund)
dotnet build src/App.vbproj -nologo -v q
