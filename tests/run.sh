#!/bin/bash
# Builds everything (program, stand-ins, tests) and runs the tests under mono, in a virtual X server
# when there is no display. Prints a closing line "N passed, N failed" and fails when a test fails.
set -e
cd "$(dirname "$0")/.."
dotnet build P2A2021.sln -nologo -v q -c Release
export MONO_IOMAP=all
# the program keeps its settings under the user's application-data folder: the tests use a fresh one
export XDG_CONFIG_HOME=$(mktemp -d)
RUNNER=$(ls -d ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe)
XML=$(mktemp)
RUN="mono $RUNNER tests/bin/Release/net48/P2A2021.Tests.dll -noshadow -parallel none -xml $XML"
set +e
if [ -z "$DISPLAY" ]; then xvfb-run -a $RUN; else $RUN; fi
RC=$?
set -e
python3 - "$XML" <<'PY'
import sys, xml.etree.ElementTree as ET
a = ET.parse(sys.argv[1]).getroot().find('assembly')
total, failed, errors, skipped = (int(a.get(k, 0)) for k in ('total', 'failed', 'errors', 'skipped'))
print('%d passed, %d failed, %d skipped' % (total - failed - skipped, failed + errors, skipped))
sys.exit(1 if failed + errors or total == 0 else 0)
PY
exit $RC
