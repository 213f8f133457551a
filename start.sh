#!/usr/bin/env bash
# Starts the stand-in PLC and OPC UA server in the background and the program (optionally with a
# configuration file). Commands for the stand-ins go to the pipe it names, e.g.
#   echo "set MB0 42" > /tmp/spslogger-simulator
set -u
cd "$(dirname "$0")"
dotnet build SPSLoggerXP.slnx -v q -nologo >/dev/null || exit 1
export MONO_IOMAP=all
pipe=/tmp/spslogger-simulator
[ -p "$pipe" ] || mkfifo "$pipe"
tail -f "$pipe" | mono stubs/Simulator/bin/Debug/Simulator.exe &
sim=$!
trap 'pkill -P $sim 2>/dev/null; kill $sim 2>/dev/null' EXIT
echo "Stand-in commands: echo \"set MB0 42\" > $pipe"
config=""
[ $# -gt 0 ] && config=$(realpath "$1")
(cd 001_SPSLoggerXP/src/bin/Debug && mono SPSLoggerXP.exe ${config:+"$config"})
