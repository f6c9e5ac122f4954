#!/usr/bin/env bash
# Builds everything and runs all tests under Mono (under Xvfb where there is no display).
set -euo pipefail
cd "$(dirname "$0")"
if [ "${1:-}" != --tests-only ]; then
  ./build.sh
  if [ -z "${DISPLAY:-}" ]; then exec xvfb-run -a -s "-screen 0 1280x800x24" "$0" --tests-only; fi
fi
root=$(pwd)
export LD_LIBRARY_PATH="$root/stubs/winapi/bin${LD_LIBRARY_PATH:+:$LD_LIBRARY_PATH}" MONO_IOMAP=all
runner="$HOME/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
# The tests write settings and the Run value into Mono's registry under $HOME: a fresh one each run.
# Web pages and documents that they open reach the browser stand-in, as in run.sh.
export HOME="$(mktemp -d)" BROWSER_LOG="$(mktemp)" PATH="$root/stubs/browser:$PATH"
LD_PRELOAD="$root/stubs/browser/bin/libopenurl.so" mono "$runner" \
  */tests/*/bin/Debug/net48/*.Tests.dll -noshadow
