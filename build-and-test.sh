#!/usr/bin/env bash
# Builds the program, its stand-ins and the tests, starts the database and the local servers they need,
# and runs the tests under Mono and Xvfb.
set -euo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all LANG=it_IT.UTF-8
stubs/servers/mariadb.sh reload
stubs/servers/hosts.sh
for s in smtp ftp printer; do stubs/servers/$s.sh start; done
dotnet build src/WindowsApplication1.vbproj -nologo -v q
# Mono's file dialogs open in the last folder used or in the Desktop, and stop on one that is missing.
mkdir -p "$HOME/Desktop"
xvfb-run -a dotnet test tests/WindowsApplication1.Tests.vbproj -nologo
