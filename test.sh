#!/usr/bin/env bash
# Builds Tools.sln and runs the tests under Mono; starts Xvfb when no display is set.
set -euo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all
dotnet build Tools.sln -v q -nologo
if [ -z "${DISPLAY:-}" ]; then
  Xvfb :97 -screen 0 1280x1024x24 -nolisten tcp >/dev/null 2>&1 &
  xvfb=$!
  trap 'kill $xvfb 2>/dev/null || true' EXIT
  export DISPLAY=:97
  sleep 1
fi
dotnet test tests/Tests.vbproj --no-build -nologo "$@"
