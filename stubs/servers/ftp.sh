#!/usr/bin/env bash
# Stand-in for the program's update site (ftp.updates.example, FrmMDI.Avvio.vb "AggiornaProgramma"):
# a local pyftpdlib FTP server on 127.0.0.1:21 (passive ports 30000-30009) that accepts only the
# login the code uses ("<FTP_USER>" / "<FTP_PASSWORD>", read-only) and holds, under the path the
# client asks for (www.updates.example/download/update/):
#   USgo.exe                  the file given as argument or in $USGO_EXE (default: the program's
#                             build output src/bin/Debug/net48/USgo.exe); not served if missing
#   AxInterop.AcroPDFLib.dll, Interop.AcroPDFLib.dll   small placeholder files
# Needs hosts.sh run (the name must resolve to 127.0.0.1). On "start" while running, the served
# files are refreshed.
#   ftp.sh start [file-to-serve-as-USgo.exe] | stop
set -e
here=$(cd "$(dirname "$0")" && pwd); root=$(cd "$here/../.." && pwd)
state=/var/tmp/usgo-ftp; files=$state/root; dir=$files/www.updates.example/download/update; port=21
exe=${2:-${USGO_EXE:-$root/src/bin/Debug/net48/USgo.exe}}
. "$(dirname "$0")/pyserver.sh"

PY=$(cat <<'PYEOF'
import sys
from pyftpdlib.authorizers import DummyAuthorizer
from pyftpdlib.handlers import FTPHandler
from pyftpdlib.servers import FTPServer

files, port = sys.argv[1], int(sys.argv[2])
auth = DummyAuthorizer()
auth.add_user("<FTP_USER>", "<FTP_PASSWORD>", files, perm="elr")
FTPHandler.authorizer = auth
FTPHandler.passive_ports = range(30000, 30010)
FTPServer(("127.0.0.1", port), FTPHandler).serve_forever()
PYEOF
)

case "${1:-start}" in
  start)
    mkdir -p "$dir"
    if [ -f "$exe" ]; then
      cp -f "$exe" "$dir/USgo.exe"
    else
      rm -f "$dir/USgo.exe"; echo "ftp.sh: $exe not found, USgo.exe not served" >&2
    fi
    for f in AxInterop.AcroPDFLib.dll Interop.AcroPDFLib.dll; do
      [ -f "$dir/$f" ] || echo "placeholder for $f (the Acrobat PDF control interop, not used by the program)" > "$dir/$f"
    done
    if alive && up; then exit 0; fi
    launch "$files" $port
    ;;
  stop)
    halt
    ;;
  *) echo "usage: $0 start [file] | stop" >&2; exit 2 ;;
esac
