#!/usr/bin/env bash
# Stand-in for the office printer the program prints to (PrintDocument.Print in the print forms):
# CUPS with a cups-pdf printer named PDF, made the default. Each job becomes a PDF file in the
# printing user's ~/PDF (root: /root/PDF).
#   printer.sh start | stop
set -e
running() { LC_ALL=C lpstat -r 2>/dev/null | grep -q 'is running'; }
case "${1:-start}" in
  start)
    if ! running; then
      mkdir -p /run/cups
      /usr/sbin/cupsd
      for i in $(seq 60); do running && break; sleep 0.5; done
      running || { echo "printer.sh: cupsd did not start" >&2; exit 1; }
    fi
    if ! lpstat -p PDF >/dev/null 2>&1; then   # lpadmin warns that drivers are deprecated: shown only on failure
      out=$(lpadmin -p PDF -v cups-pdf:/ -E -m lsb/usr/cups-pdf/CUPS-PDF_opt.ppd 2>&1) || { echo "$out" >&2; exit 1; }
    fi
    [ "$(LC_ALL=C lpstat -d 2>/dev/null)" = "system default destination: PDF" ] || lpadmin -d PDF
    ;;
  stop)
    if running; then
      kill "$(cat /run/cups/cupsd.pid 2>/dev/null || pidof -s cupsd)"
    fi
    ;;
  *) echo "usage: $0 start|stop" >&2; exit 2 ;;
esac
