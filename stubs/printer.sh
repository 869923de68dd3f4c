#!/usr/bin/env bash
# Stand-in for the printer: starts CUPS and makes Debian's cups-pdf queue "PDF" the default, so that a
# print lands as a PDF file in ~/PDF/.
set -e
pgrep -x cupsd >/dev/null || { cupsd; sleep 1; }
lpstat -p PDF >/dev/null 2>&1 || lpadmin -p PDF -E -v cups-pdf:/ -m lsb/usr/cups-pdf/CUPS-PDF_opt.ppd 2>/dev/null ||
  lpadmin -p PDF -E -v cups-pdf:/ -m "$(lpinfo -m | awk '/CUPS-PDF/{print $1; exit}')"
lpadmin -d PDF
