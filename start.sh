#!/usr/bin/env bash
# Starts the database and the local server stand-ins, builds the program if needed, and runs it under
# Mono. With no DISPLAY it opens an Xvfb screen (:90, 1920x1080, as the forms are laid out that wide) and
# starts a window manager on it if it has none, so the main window can be maximised. Arguments go to the
# program ("user,password" logs in without the dialog).
set -euo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all LANG=it_IT.UTF-8
exe=src/bin/Debug/net48/USgo.exe
[ -f "$exe" ] || dotnet build src/WindowsApplication1.vbproj -nologo -v q
stubs/servers/mariadb.sh start
stubs/servers/hosts.sh
for s in smtp ftp printer; do stubs/servers/$s.sh start; done
if [ -z "${DISPLAY:-}" ]; then
  export DISPLAY=:90
  xdpyinfo >/dev/null 2>&1 || { Xvfb :90 -screen 0 1920x1080x24 >/dev/null 2>&1 & sleep 1; }
  xprop -root _NET_SUPPORTING_WM_CHECK | grep -q "window id" || { openbox >/dev/null 2>&1 & sleep 1; }
fi
exec mono "$exe" "$@"
