#!/usr/bin/env bash
# Starts one program with the stand-ins of stubs/ (build it first with ./build.sh):
#   ./run.sh app | marquee | apprunner [arguments]
#   ./run.sh web      (the web stand-in alone, in the foreground)
# Programs run under Xvfb where there is no display. The web stand-in (port $WEB_STUB_PORT, 8089 by
# default) is started unless one already listens there, and stopped with the program.
set -euo pipefail
root=$(cd "$(dirname "$0")" && pwd)
port=${WEB_STUB_PORT:-8089}
case "${1:-}" in
  app) dir=002_StockTickerApp/src/bin/Debug/net48 exe=StockTickerApp.exe ;;
  marquee) dir=003_StockTicker/src/bin/Debug/net48 exe=StockTicker.exe ;;
  apprunner) dir=001_AppRunner/src/bin/Debug/net48 exe=AppRunner.exe ;;
  web) exec python3 "$root/stubs/web/webstub.py" "$port" ;;
  *) echo "usage: $0 app|marquee|apprunner|web [arguments]" >&2; exit 2 ;;
esac
if [ -z "${DISPLAY:-}" ]; then exec xvfb-run -a -s "-screen 0 1280x800x24" "$0" "$@"; fi
shift
if ! (exec 3<>"/dev/tcp/127.0.0.1/$port") 2>/dev/null; then
  python3 "$root/stubs/web/webstub.py" "$port" & web=$!
  trap 'kill $web' EXIT
  sleep 0.5
fi
export http_proxy="http://127.0.0.1:$port/" no_proxy=
export LD_LIBRARY_PATH="$root/stubs/winapi/bin${LD_LIBRARY_PATH:+:$LD_LIBRARY_PATH}" MONO_IOMAP=all
export PATH="$root/stubs/browser:$PATH" INSTALL_LOG="${INSTALL_LOG:-$root/stubs/web/installed.txt}"
cd "$root/$dir"
LD_PRELOAD="$root/stubs/browser/bin/libopenurl.so${LD_PRELOAD:+:$LD_PRELOAD}" mono "$exe" "$@"
