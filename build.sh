#!/usr/bin/env bash
# Builds every program and test project, and the native stand-in of stubs/winapi.
set -euo pipefail
cd "$(dirname "$0")"
mkdir -p stubs/winapi/bin
gcc -shared -fPIC -o stubs/winapi/bin/libwinapi.so stubs/winapi/winapi.c -ldl
dotnet build StockTicker.slnx -nologo -v quiet "$@"
