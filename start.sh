#!/usr/bin/env bash
# Starts the database and the local server stand-ins, builds the program if needed, and runs it under
# Mono (on an Xvfb display when there is no DISPLAY). Arguments go to the program ("user,password" logs in).
set -euo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all LANG=it_IT.UTF-8
exe=src/bin/Debug/net48/USgo.exe
[ -f "$exe" ] || dotnet build src/WindowsApplication1.vbproj -nologo -v q
stubs/servers/mariadb.sh start
stubs/servers/hosts.sh
for s in smtp ftp printer; do stubs/servers/$s.sh start; done
if [ -n "${DISPLAY:-}" ]; then exec mono "$exe" "$@"; else exec xvfb-run -a -s "-screen 0 1280x1024x24" mono "$exe" "$@"; fi
