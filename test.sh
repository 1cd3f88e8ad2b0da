#!/bin/bash
# Builds everything and runs every test (headless: the forms open under Xvfb).
set -e
cd "$(dirname "$0")"
dotnet build MT0322.slnx -v q -nologo
export MONO_IOMAP=all
LOG=$(mktemp)
set +e
# The runner is copied beside the tests so that Application.StartupPath is the program's folder (INI, schema, seed).
OUT=tests/bin/Debug/net48
cp -u "$HOME"/.nuget/packages/xunit.runner.console/2.9.3/tools/net462/* "$OUT"/
(cd "$OUT" && timeout -k 10 2400 xvfb-run -a -s "-screen 0 1280x1024x24" mono xunit.console.exe MT0322.Tests.dll -parallel none -noshadow "$@") | tee "$LOG"
rc=${PIPESTATUS[0]}
python3 - "$LOG" <<'PY'
import re
import sys
t = open(sys.argv[1], errors='replace').read()
m = re.search(r'Total: (\d+), Errors: (\d+), Failed: (\d+), Skipped: (\d+)', t)
if m:
    total, err, failed, skipped = map(int, m.groups())
    print(f"{total - failed - skipped} passed, {failed + err} failed, {skipped} skipped")
PY
exit $rc
