#!/usr/bin/env bash
# Builds the program, its stand-ins and the tests, then runs every test under Xvfb.
# As root it first starts the mail stand-in (stubs/mail/start-mail.sh).
set -e
cd "$(dirname "$0")"
if [ "$(id -u)" = 0 ]; then stubs/mail/start-mail.sh; fi
dotnet build tests/Tests.vbproj
PATH="$PWD/stubs/bin:$PATH" LAUNCH_LOG_ONLY=1 LANG=he_IL.UTF-8 MONO_IOMAP=all \
  xvfb-run -a -s "-screen 0 1280x1024x24" dotnet test tests/Tests.vbproj --no-build
