#!/usr/bin/env bash
# スタンドイン: プリンターの代わりのローカル CUPS と cups-pdf の PDF キュー。
# cups と printer-driver-cups-pdf を入れ (なければ)、このマシンで cupsd を起動し、
# キュー PDF を作って (なければ) 既定のプリンターにする。
# 印字結果は /var/spool/cups-pdf/ANONYMOUS (ユーザー名付きのジョブは ~/PDF) に PDF で出る。
set -euo pipefail
if [ ! -x /usr/sbin/cupsd ] || [ ! -e /usr/lib/cups/backend/cups-pdf ]; then
  apt-get update -qq && DEBIAN_FRONTEND=noninteractive apt-get install -y -qq cups printer-driver-cups-pdf >/dev/null
fi
running() { lpstat -r 2>/dev/null | grep -q "scheduler is running"; }
running || /usr/sbin/cupsd
for i in $(seq 1 30); do running && break; sleep 1; done
if ! lpstat -p PDF >/dev/null 2>&1; then
  ppd=$(lpinfo -m | grep -i "CUPS-PDF_opt" | head -1 | cut -d" " -f1)
  lpadmin -p PDF -E -v cups-pdf:/ -m "$ppd" 2>/dev/null
fi
cupsenable PDF
cupsaccept PDF
lpadmin -d PDF
echo "CUPS printer stand-in ready: default printer PDF"
