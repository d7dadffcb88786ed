#!/usr/bin/env bash
# Installs what the page needs (Debian's Mono host, nginx and SQLite; jQuery from npm) and builds src/ into src/bin.
set -euo pipefail
cd "$(dirname "$0")/.."
missing=()
for package in mono-fastcgi-server4 nginx-light libmono-sqlite4.0-cil sqlite3; do
    dpkg -s "$package" >/dev/null 2>&1 || missing+=("$package")
done
if [ ${#missing[@]} -gt 0 ]; then
    apt-get update -qq
    DEBIAN_FRONTEND=noninteractive apt-get install -y -qq --no-install-recommends "${missing[@]}" >/dev/null
fi
npm install --no-audit --no-fund --silent
cp node_modules/jquery/dist/jquery.min.js src/App_JScript/jquery-1.12.4.min.js
dotnet build src/App.vbproj -nologo -v quiet
