#!/usr/bin/env bash
# SK2512 の準備と実行。
#   bash run.sh test   必要なものを入れ、スタンドイン (PostgreSQL, CUPS, Xvfb) を起動し、ビルドしてテストする
#   bash run.sh start  同じ準備をしてプログラムを起動する
set -euo pipefail
cd "$(dirname "$0")"
need=""
command -v mono >/dev/null || need="$need mono-complete"
command -v Xvfb >/dev/null || need="$need xvfb"
[ -d /usr/share/fonts/opentype/ipafont-gothic ] || need="$need fonts-ipafont"
command -v pdftoppm >/dev/null || need="$need poppler-utils"
if [ -n "$need" ]; then
  apt-get update -qq && DEBIAN_FRONTEND=noninteractive apt-get install -y -qq $need >/dev/null
fi
bash stubs/pg_start.sh
bash stubs/cups_start.sh
if [ -z "${DISPLAY:-}" ]; then
  export DISPLAY=:99
  pgrep -f "Xvfb :99" >/dev/null || (rm -f /tmp/.X99-lock /tmp/.X11-unix/X99; Xvfb :99 -screen 0 1280x1024x24 >/dev/null 2>&1 &)
  sleep 1
fi
export MONO_IOMAP=all
case "${1:-test}" in
  start)
    dotnet build -v q -nologo src/SK2512.vbproj
    cd src/bin/Debug/net48 && exec mono SK2512.exe ;;
  test)
    dotnet build -v q -nologo tests/SK2512.Tests.vbproj
    cd tests/bin/Debug/net48
    rc=0
    mono xunit.console.exe SK2512.Tests.exe -noappdomain -parallel none -xml results.xml || rc=$?
    python3 - <<'PY'
import xml.etree.ElementTree as ET
a = ET.parse("results.xml").getroot().find("assembly")
print(f"{int(a.get('passed'))} passed, {int(a.get('failed')) + int(a.get('errors', 0))} failed, {int(a.get('skipped'))} skipped")
PY
    exit $rc ;;
esac
