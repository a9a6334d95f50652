#!/usr/bin/env bash
# Stand-in for the shop's printers: CUPS with a cups-pdf queue "PDF" as the default printer, so
# that what the program prints is written as a PDF file to ~/PDF. Started by build.sh and start.sh.
pgrep -x cupsd >/dev/null || cupsd
for i in $(seq 1 20); do lpstat -r >/dev/null 2>&1 && break; sleep 0.5; done
lpstat -p PDF >/dev/null 2>&1 || lpadmin -p PDF -v cups-pdf:/ -P /usr/share/ppd/cups-pdf/CUPS-PDF_opt.ppd -E 2>/dev/null
lpadmin -d PDF
