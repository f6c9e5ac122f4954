#!/usr/bin/env bash
# Builds every program and test project, the native stand-ins of stubs/winapi and stubs/browser and
# the installer stand-in that stubs/web serves.
set -euo pipefail
cd "$(dirname "$0")"
mkdir -p stubs/winapi/bin stubs/browser/bin stubs/web/bin
gcc -shared -fPIC -o stubs/winapi/bin/libwinapi.so stubs/winapi/winapi.c -ldl
gcc -shared -fPIC -o stubs/browser/bin/libopenurl.so stubs/browser/openurl.c -ldl
mcs -nologo -out:stubs/web/bin/StockTickerSetup.exe stubs/web/StockTickerSetup.cs
dotnet build StockTicker.slnx -nologo -v quiet "$@"
