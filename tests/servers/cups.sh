#!/usr/bin/env bash
# cups.sh start|stop: a local CUPS scheduler with a cups-pdf queue "PDF" as the default printer.
# Mono prints (even to a preview) only when a printer is installed.
set -u
SUDO=""; [ "$(id -u)" = 0 ] || SUDO=sudo
PID="$(cd "$(dirname "$0")/../.." && pwd)/build/cupsd.pid"
case "${1:-}" in
  start)
    running() { lpstat -r 2>/dev/null | grep -q "scheduler is running"; }
    if ! running; then
      mkdir -p "$(dirname "$PID")"; $SUDO mkdir -p /run/cups
      $SUDO /usr/sbin/cupsd -f >/dev/null 2>&1 & echo $! > "$PID"
      for _ in $(seq 20); do running && break; sleep 0.5; done
    fi
    $SUDO lpadmin -p PDF -v cups-pdf:/ -E -P /usr/share/ppd/cups-pdf/CUPS-PDF_opt.ppd 2>/dev/null
    $SUDO lpadmin -d PDF
    ;;
  stop)
    $SUDO lpadmin -x PDF 2>/dev/null
    if [ -f "$PID" ]; then $SUDO kill "$(cat "$PID")"; rm -f "$PID"; fi
    ;;
  *) echo "usage: $0 start|stop"; exit 2 ;;
esac
