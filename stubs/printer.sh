#!/usr/bin/env bash
# Stand-in for the shop's printer, not part of the program: installs CUPS with cups-pdf if missing,
# starts cupsd and adds the default queue SK5020-PDF, which writes each print job to a PDF file in
# ~/PDF of the user who printed (cups-pdf's "Out"). 即印字 (F6) and the settings dialog's printer
# list reach it through Mono's printing (libcups); Mono's preview and PDF need a printer as well.
set -euo pipefail
if ! command -v cupsd >/dev/null || [ ! -e /usr/lib/cups/backend/cups-pdf ]; then
  apt-get update -q
  DEBIAN_FRONTEND=noninteractive apt-get install -y -q cups printer-driver-cups-pdf
fi
lpstat -r 2>/dev/null | grep -q "is running" || cupsd
for i in $(seq 1 30); do lpstat -r 2>/dev/null | grep -q "is running" && break; sleep 1; done
lpstat -v SK5020-PDF >/dev/null 2>&1 || \
  lpadmin -p SK5020-PDF -E -v cups-pdf:/ -P /usr/share/ppd/cups-pdf/CUPS-PDF_opt.ppd -D "SK5020 PDF (stand-in printer)"
lpadmin -d SK5020-PDF
lpstat -p -d
