#!/usr/bin/env bash
# Builds WisEx and runs its tests (run.sh test) or starts it (run.sh start), installing first the
# Debian packages that are missing and starting Xvfb with openbox when there is no display. Both
# put the stand-ins for the device's own parts (stubs/) beside WisEx.exe; the start also lays out
# the news client's data, its registry key and a server for the article pages.
set -euo pipefail
cd "$(dirname "$0")"
packages="gcc python3 xdotool mono-devel libmono-system-windows-forms4.0-cil libmono-i18n-cjk4.0-cil libgdiplus xvfb xauth openbox"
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
beside() {
  gcc -shared -fPIC -o "$1/libcoredll.so" stubs/coredll/coredll.c
  install -m 755 stubs/disconnect.exe "$1/disconnect.exe"
}
case "${1:-}" in
  test)
    dotnet build tests
    beside tests/bin/Debug/net48
    dotnet test tests --no-build
    ;;
  start)
    dotnet build src
    beside src/bin/Debug/net48
    rm -rf "/Application Data/FeedBase"
    mkdir -p "/Application Data"
    cp -r stubs/FeedBase "/Application Data/FeedBase"
    key=~/.mono/registry/CurrentUser/software/sharp/feedbase
    mkdir -p "$key"
    echo '<values><value name="PushExec" type="int">0</value></values>' > "$key/values.xml"
    python3 -m http.server 8731 --bind 127.0.0.1 --directory stubs/pages >/dev/null 2>&1 &
    trap 'kill $(jobs -p) 2>/dev/null' EXIT
    mono src/bin/Debug/net48/WisEx.exe
    ;;
  *)
    echo "usage: run.sh test|start" >&2
    exit 2
    ;;
esac
