#!/usr/bin/env bash
# tests/servers/ftp.sh start|stop
# Local FTP server for the UpdateManager tests: Debian's pyftpdlib (/usr/bin/python3) on 127.0.0.1:21
# with the code's placeholder account, serving a copy of tests/data/ftp made at start in $STATE/root so
# that the tests never touch the repository. Run as root (port 21).
set -u
STATE="${TMPDIR:-/tmp}/updatemanager-ftp"
DATA="$(cd "$(dirname "$0")/../data/ftp" && pwd)"

stop() {
  if [ -f "$STATE/server.pid" ]; then
    kill "$(cat "$STATE/server.pid")" 2>/dev/null
    for _ in $(seq 20); do kill -0 "$(cat "$STATE/server.pid")" 2>/dev/null || break; sleep 0.2; done
  fi
  rm -rf "$STATE"
}

start() {
  stop
  mkdir -p "$STATE/root" && cp -r "$DATA/." "$STATE/root/" || exit 1
  nohup /usr/bin/python3 -m pyftpdlib -i 127.0.0.1 -p 21 -r 60000-60099 -w -d "$STATE/root" \
    -u YOUR_FTP_USERNAME -P YOUR_FTP_PASSWORD > "$STATE/server.log" 2>&1 &
  echo $! > "$STATE/server.pid"
  for _ in $(seq 50); do
    (exec 3<>/dev/tcp/127.0.0.1/21) 2>/dev/null && return 0
    sleep 0.2
  done
  echo "ftp.sh: server did not start" >&2; cat "$STATE/server.log" >&2; exit 1
}

case "${1:-}" in
  start) start ;;
  stop) stop ;;
  *) sed -n '2p' "$0"; exit 2 ;;
esac
