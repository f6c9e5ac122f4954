#!/usr/bin/env bash
# Starts one program with the stand-ins of stubs/ (build it first with ./build.sh):
#   ./run.sh marquee | apprunner [arguments]
# Under Xvfb where there is no display.
set -euo pipefail
root=$(cd "$(dirname "$0")" && pwd)
case "${1:-}" in
  marquee) dir=003_StockTicker/src/bin/Debug/net48 exe=StockTicker.exe ;;
  apprunner) dir=001_AppRunner/src/bin/Debug/net48 exe=AppRunner.exe ;;
  *) echo "usage: $0 marquee|apprunner [arguments]" >&2; exit 2 ;;
esac
if [ -z "${DISPLAY:-}" ]; then exec xvfb-run -a -s "-screen 0 1280x800x24" "$0" "$@"; fi
shift
export LD_LIBRARY_PATH="$root/stubs/winapi/bin${LD_LIBRARY_PATH:+:$LD_LIBRARY_PATH}" MONO_IOMAP=all
export PATH="$root/stubs/browser:$PATH"
cd "$root/$dir"
exec mono "$exe" "$@"
