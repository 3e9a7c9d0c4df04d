#!/usr/bin/env bash
# Arranca MDIFra aqui: MariaDB local con el esquema, la impresora PDF de CUPS y el programa bajo Mono.
set -e
top=$(cd "$(dirname "$0")" && pwd)
bash "$top/db/start-db.sh"
bash "$top/tools/printer.sh" || true
exe="$top/src/bin/Debug/net48/MDIFra.exe"
[ -f "$exe" ] || dotnet build "$top/src/MDIFra.vbproj" -nologo -v q
if [ -z "$DISPLAY" ]; then
  export DISPLAY=:99
  xdpyinfo >/dev/null 2>&1 || { setsid Xvfb :99 -screen 0 1280x1024x24 >/dev/null 2>&1 < /dev/null & for i in $(seq 1 20); do xdpyinfo >/dev/null 2>&1 && break; sleep 0.5; done; }
fi
cd "$(dirname "$exe")"
LANG=es_ES.UTF-8 MONO_IOMAP=all exec mono MDIFra.exe
