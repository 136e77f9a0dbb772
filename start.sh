#!/usr/bin/env bash
# Starts keitai under Mono; without a display it starts Xvfb and openbox first.
set -eu
cd "$(dirname "$0")"
if [ -z "${DISPLAY:-}" ]; then
  Xvfb :99 -screen 0 1280x1024x24 >/dev/null 2>&1 &
  export DISPLAY=:99
  sleep 2
  openbox >/dev/null 2>&1 &
  sleep 1
fi
export MONO_IOMAP=all
cd src/bin/Debug/net48
exec mono keitai.exe
