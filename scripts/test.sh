#!/bin/bash
# Installs what is missing (Debian), builds, starts the test database and runs the xunit tests
# under Mono and Xvfb.
set -e
top=$(cd "$(dirname "$0")/.." && pwd)
need=""
for p in mono-complete libgdiplus xvfb xauth fonts-ipafont-gothic postgresql; do
  dpkg -s "$p" >/dev/null 2>&1 || need="$need $p"
done
if [ -n "$need" ]; then
  apt-get update
  DEBIAN_FRONTEND=noninteractive apt-get install -y $need
fi
dotnet build "$top/tests/MT2203.Tests/MT2203.Tests.vbproj" -nologo -v q
port=${MT2203_PGPORT:-54329}
"$top/scripts/pg.sh" postgres
psql -q -h 127.0.0.1 -p "$port" -U postgres -d postgres -c "DROP DATABASE IF EXISTS mt2203_test"
"$top/scripts/pg.sh" mt2203_test
bin=$top/tests/MT2203.Tests/bin/Debug/net48
cp -n "$HOME"/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/* "$bin"/
cd "$bin"
MONO_IOMAP=all MT2203_PGPORT=$port xvfb-run -a -s "-screen 0 1280x1024x24" \
  mono xunit.console.exe MT2203.Tests.dll -noappdomain -parallel none -noshadow "$@"
