#!/usr/bin/env bash
# La impresora de esta maquina: CUPS con cups-pdf, una impresora PDFCreator por defecto
# (escribe los PDF en $HOME/PDF).
pgrep -x cupsd >/dev/null || cupsd
for i in $(seq 1 20); do lpstat -r 2>/dev/null | grep -q "is running" && break; sleep 0.5; done
lpstat -p PDFCreator >/dev/null 2>&1 || lpadmin -p PDFCreator -v cups-pdf:/ -E -P /usr/share/ppd/cups-pdf/CUPS-PDF_opt.ppd
lpadmin -d PDFCreator
