#!/usr/bin/env bash
# Builds everything and runs all tests under Mono (with an X display of its own when none is set).
set -u
cd "$(dirname "$0")"
dotnet build SPSLoggerXP.slnx -v q -nologo || exit 1
if [ -z "${DISPLAY:-}" ]; then
  Xvfb :97 -screen 0 1280x1024x24 >/dev/null 2>&1 &
  xvfb=$!
  trap 'kill $xvfb 2>/dev/null' EXIT
  export DISPLAY=:97
  sleep 1
fi
export MONO_IOMAP=all
mono ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net452/xunit.console.exe tests/bin/Debug/Tests.dll -parallel none -noshadow
