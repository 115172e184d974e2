#!/bin/sh
# STAND-IN for a printer (ListViewPrint, the print preview): Debian's CUPS with the cups-pdf queue "PDF",
# made the default, which writes every print job as a PDF file into ~/PDF. Starts cupsd if it isn't running.
pgrep -x cupsd >/dev/null || cupsd
for i in 1 2 3 4 5 6 7 8 9 10; do lpstat -r 2>/dev/null | grep -q "is running" && break; sleep 0.5; done
lpstat -p PDF >/dev/null 2>&1 || lpadmin -p PDF -v cups-pdf:/ -m lsb/usr/cups-pdf/CUPS-PDF_opt.ppd -E
lpadmin -d PDF
