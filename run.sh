#!/bin/bash
# Starts what the program needs on 127.0.0.1: MariaDB on port 3316 loaded with src/schema.sql
# (data kept in .db/, reset at each run) and the repository stand-in stubs/repo on port 8089.
# Then, under a display (Xvfb :57 when none is set), "./run.sh" builds and starts the program,
# "./run.sh test" builds and runs the tests.
set -e
cd "$(dirname "$0")"
D=$PWD/.db
A="--no-defaults -uroot --socket=$D/mysqld.sock"
if ! mariadb-admin $A ping >/dev/null 2>&1; then
  [ -d $D/data ] || mariadb-install-db --no-defaults --user=root --datadir=$D/data \
    --auth-root-authentication-method=normal --skip-test-db >/dev/null
  mariadbd --no-defaults --user=root --datadir=$D/data --bind-address=127.0.0.1 --port=3316 \
    --socket=$D/mysqld.sock --pid-file=$D/mysqld.pid --log-error=$D/error.log --skip-name-resolve \
    --lower-case-table-names=0 --old-mode=UTF8_IS_UTF8MB3,NO_NULL_COLLATION_IDS &
  until mariadb-admin $A ping >/dev/null 2>&1; do sleep 1; done
fi
mariadb $A < src/schema.sql
if ! (exec 3<>/dev/tcp/127.0.0.1/8089) 2>/dev/null; then
  (cd stubs/repo && exec python3 -m http.server 8089 --bind 127.0.0.1 >/dev/null 2>&1 &)
  sleep 1
fi
if [ -z "$DISPLAY" ]; then
  Xvfb :57 >/dev/null 2>&1 &
  export DISPLAY=:57
  sleep 1
fi
export MONO_IOMAP=all
if [ "$1" = test ]; then
  export XDG_CONFIG_HOME=$D/config # the tests start with no saved settings, apart from the user's
  rm -rf $D/config/BelnoZo
  dotnet build tests
  cd tests/bin/Debug/net48 && mono xunit.console.exe BelnoZo.Tests.dll
else
  dotnet build src
  cd src/bin/Debug/net48 && mono BelnoZo.exe
fi
