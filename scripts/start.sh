#!/bin/bash
# Starts MT2203: the database (scripts/pg.sh), then the built program under Mono, passing the
# arguments on (for example "2" presets the period option 2). Builds the program first when it is
# not built. Runs under xvfb-run where there is no display.
set -e
top=$(cd "$(dirname "$0")/.." && pwd)
"$top/scripts/pg.sh"
exe=$top/src/bin/Debug/net48/MT2203.exe
[ -f "$exe" ] || dotnet build "$top/src/MT2203.vbproj" -nologo -v q
export MONO_IOMAP=all
if [ -n "$DISPLAY" ]; then
  exec mono "$exe" "$@"
else
  exec xvfb-run -a -s "-screen 0 1280x1024x24" mono "$exe" "$@"
fi
