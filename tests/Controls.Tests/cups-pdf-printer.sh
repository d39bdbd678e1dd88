#!/usr/bin/env bash
# A stand-in printer for the print and PDF tests: Mono prints only through CUPS, so a cups-pdf queue
# (prints to PDF files) is made the default printer. Needs root; cupsd listens on localhost only.
set -euo pipefail
export DEBIAN_FRONTEND=noninteractive
for p in cups printer-driver-cups-pdf poppler-utils; do
  dpkg -s "$p" >/dev/null 2>&1 || { apt-get update -qq; apt-get install -y -qq cups printer-driver-cups-pdf poppler-utils >/dev/null; break; }
done
mkdir -p /run/cups
pgrep -x cupsd >/dev/null || /usr/sbin/cupsd
for i in 1 2 3 4 5 6 7 8 9 10; do lpstat -r >/dev/null 2>&1 && break; sleep 1; done
lpstat -p PDF >/dev/null 2>&1 || lpadmin -p PDF -v cups-pdf:/ -E -P /usr/share/ppd/cups-pdf/CUPS-PDF_opt.ppd 2>/dev/null
lpadmin -d PDF
