#!/usr/bin/env bash
# Stands in for the printer a user of the program has installed. On Windows the print dialog lists
# the installed printers and PrintDocument.Print sends the pages to one of them; under Mono the
# printers are the queues of the local CUPS scheduler (libcups), and with no queue Print() fails.
# This script sets up a CUPS queue that prints into PDF files (cups-pdf, Debian package
# printer-driver-cups-pdf), so that a print of the program lands as a PDF file that can be read.
#
# Usage (as root; safe to run again, it only does what is missing):
#   setup-pdf-printer.sh            install cups + cups-pdf + poppler-utils if missing, start the
#                                   scheduler if it is not running, create the queue and make it the
#                                   default; prints the queue name and the PDF folder
#   setup-pdf-printer.sh --remove   delete the queue again (no printer installed)
#   setup-pdf-printer.sh --stop     stop the scheduler this script started (pid file below)
#
# Environment:
#   PDF_PRINTER  queue name (default PDF)
#   PDF_DIR      folder the PDF files land in (default /var/spool/cups-pdf/out), one file per job,
#                named after the job title (the program prints as "document")
#
# pdftoppm (poppler-utils) turns a printed PDF into PNG pages: pdftoppm -png -r 60 FILE.pdf page
set -euo pipefail

QUEUE="${PDF_PRINTER:-PDF}"
OUT="${PDF_DIR:-/var/spool/cups-pdf/out}"
PIDFILE=/run/obdera-cupsd.pid
PPD=/usr/share/ppd/cups-pdf/CUPS-PDF_opt.ppd
CONF=/etc/cups/cups-pdf.conf

scheduler_running() {
    lpstat -r 2>/dev/null | grep -q "is running"
}

case "${1:-}" in
    --remove)
        if scheduler_running && lpstat -p "$QUEUE" >/dev/null 2>&1; then
            lpadmin -x "$QUEUE"
            echo "queue $QUEUE removed"
        else
            echo "no queue $QUEUE"
        fi
        exit 0
        ;;
    --stop)
        if [ -f "$PIDFILE" ] && kill -0 "$(cat "$PIDFILE")" 2>/dev/null; then
            kill "$(cat "$PIDFILE")"
            rm -f "$PIDFILE"
            echo "scheduler stopped"
        else
            echo "no scheduler started by this script"
        fi
        exit 0
        ;;
    "") ;;
    *)
        echo "usage: $0 [--remove|--stop]" >&2
        exit 2
        ;;
esac

# 1. packages
if ! command -v cupsd >/dev/null || ! command -v lpadmin >/dev/null || [ ! -f "$PPD" ] \
        || ! command -v pdftoppm >/dev/null; then
    export DEBIAN_FRONTEND=noninteractive
    pkgs="cups cups-client printer-driver-cups-pdf poppler-utils"
    apt-get install -y --no-install-recommends $pkgs >/dev/null \
        || { apt-get update >/dev/null && apt-get install -y --no-install-recommends $pkgs >/dev/null; }
fi

# 2. where cups-pdf writes: one folder for every user, so that a print is found in one place.
#    (cups-pdf's Ghostscript call turns a page whose text runs mostly sideways, e.g. the program's
#    rotated Data and Events diagram, to landscape in the PDF.)
mkdir -p "$OUT"
chmod 1777 "$OUT"
if ! grep -qx "Out $OUT" "$CONF" || grep -q "^GSCall " "$CONF"; then
    sed -i -e '/^Out /d' -e '/^AnonDirName /d' -e '/^GSCall /d' "$CONF"
    printf 'Out %s\nAnonDirName %s\n' "$OUT" "$OUT" >> "$CONF"
fi

# 3. the scheduler (no service manager on this machine: start cupsd by hand)
if ! scheduler_running; then
    mkdir -p /run/cups
    /usr/sbin/cupsd
    for _ in $(seq 1 50); do
        scheduler_running && break
        sleep 0.2
    done
    scheduler_running || { echo "cupsd did not start" >&2; exit 1; }
    pgrep -o -x cupsd > "$PIDFILE" || true
fi

# 4. the queue, enabled, accepting jobs and the default printer
if ! lpstat -p "$QUEUE" >/dev/null 2>&1; then
    lpadmin -p "$QUEUE" -E -v cups-pdf:/ -P "$PPD" -o printer-is-shared=false
fi
cupsenable "$QUEUE"
cupsaccept "$QUEUE"
lpadmin -d "$QUEUE"

echo "printer $QUEUE ready, PDF files go to $OUT"
