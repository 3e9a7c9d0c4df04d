#!/usr/bin/env bash
# Compila MDIFra y sus pruebas y las pasa bajo Mono, con MariaDB local, Xvfb y la impresora PDF.
set -e
top=$(cd "$(dirname "$0")" && pwd)
cd "$top"
dotnet build tests/MDIFra.Tests.vbproj -nologo -v q
bash db/start-db.sh
bash tools/printer.sh || true
if [ -z "$DISPLAY" ]; then
  export DISPLAY=:${MDIFRA_DISPLAY:-98}
  xdpyinfo >/dev/null 2>&1 || { setsid Xvfb "$DISPLAY" -screen 0 1280x1024x24 >/dev/null 2>&1 < /dev/null & for i in $(seq 1 20); do xdpyinfo >/dev/null 2>&1 && break; sleep 0.5; done; }
fi
runner=$(ls ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe)
cd tests/bin/Debug/net48
log=$(mktemp /tmp/mdifra-tests.XXXXXX.log)
set +e
for try in 1 2; do
  LANG=es_ES.UTF-8 MONO_IOMAP=all mono "$runner" MDIFra.Tests.dll -parallel none -noshadow "$@" | tee "$log"
  rc=${PIPESTATUS[0]}
  # Mono a veces no abre la pantalla al arrancar: se repite una vez
  grep -aq "Could not open display" "$log" || break
done
set -e
line=$(grep -aE "Total: [0-9]+, Errors: [0-9]+, Failed: [0-9]+" "$log" | tail -1)
total=$(echo "$line" | sed -E 's/.*Total: ([0-9]+).*/\1/')
errors=$(echo "$line" | sed -E 's/.*Errors: ([0-9]+).*/\1/')
failed=$(echo "$line" | sed -E 's/.*Failed: ([0-9]+).*/\1/')
skipped=$(echo "$line" | sed -E 's/.*Skipped: ([0-9]+).*/\1/')
[ -n "$total" ] || { total=0; failed=1; errors=0; skipped=0; }
echo "$((total - failed - skipped)) passed, $((failed + errors)) failed"
exit $rc
