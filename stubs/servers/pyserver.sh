# Sourced by smtp.sh and ftp.sh: the running of a Python server stand-in whose state folder is
# $state, whose code is $PY and which listens on 127.0.0.1:$port.
up() { (exec 3<>/dev/tcp/127.0.0.1/$port) 2>/dev/null; }
alive() { [ -f "$state/pid" ] && kill -0 "$(cat "$state/pid")" 2>/dev/null; }
# Starts the server with the arguments given and ends the script once it answers (1 if it dies).
launch() {
  printf '%s\n' "$PY" > "$state/server.py"
  setsid /usr/bin/python3 "$state/server.py" "$@" >"$state/log" 2>&1 < /dev/null &
  echo $! > "$state/pid"
  for i in $(seq 40); do up && exit 0; alive || break; sleep 0.25; done
  cat "$state/log" >&2; exit 1
}
halt() {
  if alive; then kill "$(cat "$state/pid")"; fi
  rm -f "$state/pid"
}
