#!/usr/bin/env bash
# Starts, on 127.0.0.1 only, the stand-ins the installer (011) needs besides those of start.sh:
#   - Downloads/downloads.sh, the download host (JOIN.exe, Join.zip): port $STUB_DOWNLOADS_PORT (18081);
#   - CnpjWs/cnpj_ws.py, the CNPJ lookup service: port $STUB_CNPJ_PORT (18082);
#   - Licencas/licencas.py, the licence server, which refuses everything: port $STUB_LICENCAS_PORT (18083).
# "stubs/instalador.sh stop" stops them.
set -euo pipefail
RAIZ=$(cd "$(dirname "$0")/.." && pwd)
RUN=${STUB_RUN_DIR:-/tmp/stubs-run}
mkdir -p "$RUN"
for nome in downloads cnpj_ws licencas; do  # what an earlier start left running
  if [ -f "$RUN/$nome.pid" ]; then kill "$(cat "$RUN/$nome.pid")" 2>/dev/null || true; fi
  rm -f "$RUN/$nome.pid"
done
if [ "${1:-}" = stop ]; then exit 0; fi

iniciar() {  # name, port, command...
  local nome=$1 porta=$2
  shift 2
  "$@" >"$RUN/$nome.log" 2>&1 </dev/null &
  echo $! >"$RUN/$nome.pid"
  timeout 180 bash -c "until (exec 3<>/dev/tcp/127.0.0.1/$porta) 2>/dev/null; do sleep 0.2; done" ||
    { echo "stand-in $nome did not start on port $porta (see $RUN/$nome.log)" >&2; exit 1; }
}
iniciar downloads "${STUB_DOWNLOADS_PORT:=18081}" bash "$RAIZ/stubs/Downloads/downloads.sh" "$STUB_DOWNLOADS_PORT"
iniciar cnpj_ws "${STUB_CNPJ_PORT:=18082}" python3 "$RAIZ/stubs/CnpjWs/cnpj_ws.py" --port "$STUB_CNPJ_PORT"
iniciar licencas "${STUB_LICENCAS_PORT:=18083}" python3 "$RAIZ/stubs/Licencas/licencas.py" --port "$STUB_LICENCAS_PORT"
echo "stand-ins up: downloads 127.0.0.1:$STUB_DOWNLOADS_PORT, CNPJ 127.0.0.1:$STUB_CNPJ_PORT, licences (refusing) 127.0.0.1:$STUB_LICENCAS_PORT"
