#!/bin/sh
# Test printers for the print tests (run as root before them): two CUPS queues, "Office" and
# "Plotter", with CUPS's sample PCL driver (papers US Letter, Tabloid, A3, A4 ...) and no device
# behind them (file:/dev/null). Mono lists them as PrinterSettings.InstalledPrinters; what a print
# sends is recorded by the PdfPrintingNet stand-in, not by CUPS.
set -e
command -v cupsd >/dev/null || { apt-get update -qq; DEBIAN_FRONTEND=noninteractive apt-get install -y -qq --no-install-recommends cups-daemon cups-client cups-ppdc >/dev/null; }
pgrep -x cupsd >/dev/null || /usr/sbin/cupsd
sleep 1
ppd=$(mktemp -d)
ppdc -d "$ppd" /usr/share/cups/drv/sample.drv
for p in Office Plotter; do lpadmin -p "$p" -E -v file:/dev/null -P "$ppd/generpcl.ppd" 2>/dev/null; done
rm -rf "$ppd"
lpstat -p | grep -c enabled
