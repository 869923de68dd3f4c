#!/usr/bin/env bash
# Installs what is missing, builds, creates the database and runs the tests under Xvfb.
# The results land in tests/TestResults/results.xml.
set -e
cd "$(dirname "$0")"
./install.sh
stubs/db/setup.sh
mkdir -p tests/TestResults
cd tests/bin/Debug/net48
export LANG=ja_JP.UTF-8 MONO_IOMAP=all
xvfb-run -a -s "-screen 0 1280x1024x24" mono xunit.console.exe SK5004.Tests.dll -noappdomain -xml ../../../TestResults/results.xml
