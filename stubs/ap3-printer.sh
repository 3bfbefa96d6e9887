#!/usr/bin/env bash
# Stand-in for the receipt printer AP3: a CUPS queue on the cups-pdf virtual printer, which
# writes each printed document as a PDF into $HOME/PDF, and the status file that
# stubs/StatusMonitor reads (AP3.status in the temp folder, status 0: normal).
# Installs what is missing, starts cupsd when it is not running and adds the queue when it is not there.
set -e
if [ ! -e /usr/lib/cups/backend/cups-pdf ]; then
    apt-get update
    DEBIAN_FRONTEND=noninteractive apt-get install -y cups printer-driver-cups-pdf
fi
pgrep -x cupsd >/dev/null || cupsd
for i in $(seq 50); do [ "$(lpstat -r 2>/dev/null)" = "scheduler is running" ] && break; sleep 0.2; done
lpstat -p AP3 >/dev/null 2>&1 || lpadmin -p AP3 -E -v cups-pdf:/ -m lsb/usr/cups-pdf/CUPS-PDF_noopt.ppd 2>/dev/null
echo 0 > "${TMPDIR:-/tmp}/AP3.status"
