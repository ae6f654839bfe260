#!/usr/bin/env bash
# Builds WisEx and runs its tests (run.sh test) or starts it (run.sh start), installing first the
# Debian packages that are missing and starting Xvfb with openbox when there is no display.
set -euo pipefail
cd "$(dirname "$0")"
packages="mono-devel libmono-system-windows-forms4.0-cil libmono-i18n-cjk4.0-cil libgdiplus xvfb xauth openbox"
missing=$(for p in $packages; do dpkg -s "$p" >/dev/null 2>&1 || echo "$p"; done)
if [ -n "$missing" ]; then
  apt-get update -q && DEBIAN_FRONTEND=noninteractive apt-get install -y -q $missing
fi
if [ -z "${DISPLAY:-}" ]; then
  export DISPLAY=:77
  Xvfb "$DISPLAY" -screen 0 1024x768x24 >/dev/null 2>&1 &
  sleep 2
  openbox >/dev/null 2>&1 &
  sleep 1
fi
export MONO_IOMAP=all
case "${1:-}" in
  test)
    dotnet test tests
    ;;
  start)
    dotnet build src
    exec mono src/bin/Debug/net48/WisEx.exe
    ;;
  *)
    echo "usage: run.sh test|start" >&2
    exit 2
    ;;
esac
