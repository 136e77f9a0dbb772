#!/usr/bin/env bash
# Builds and starts keitai under Mono with its stand-ins (the school web server and the browser engine);
# without a display it starts Xvfb and openbox first.
set -eu
cd "$(dirname "$0")"
dotnet build tests -nologo -v q
if [ -z "${DISPLAY:-}" ]; then
  Xvfb :99 -screen 0 1280x1024x24 >/dev/null 2>&1 &
  export DISPLAY=:99
  sleep 2
  openbox >/dev/null 2>&1 &
  sleep 1
fi
mono stubs/web/bin/Debug/net48/web.exe src/bin/Debug/net48/url.txt &
trap 'kill $!' EXIT
export MONO_IOMAP=all MONO_BROWSER_ENGINE=webkit MONO_PATH=$PWD/stubs/mono-webkit/bin/Debug/net48
mono src/bin/Debug/net48/keitai.exe
