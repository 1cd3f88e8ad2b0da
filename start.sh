#!/bin/bash
# Builds the program and starts it on the database named in INI/共通設定.xml
# (made from the schema and the seed when it does not exist yet).
# Headless: xvfb-run -a bash start.sh
set -e
cd "$(dirname "$0")"
dotnet build src/MT0322.vbproj -v q -nologo
cd src/bin/Debug/net48
MONO_IOMAP=all exec mono MT0322.exe "$@"
