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

parar() {
  for nome in downloads cnpj_ws licencas; do
    if [ -f "$RUN/$nome.pid" ]; then
      kill "$(cat "$RUN/$nome.pid")" 2>/dev/null || true
      rm -f "$RUN/$nome.pid"
    fi
  done
}

esperar_porta() {  # port, seconds
  for _ in $(seq 1 $(($2 * 10))); do
    (exec 3<>"/dev/tcp/127.0.0.1/$1") 2>/dev/null && return 0
    sleep 0.1
  done
  echo "stand-in on port $1 did not start" >&2
  return 1
}

if [ "${1:-}" = stop ]; then parar; exit 0; fi
parar
bash "$RAIZ/stubs/Downloads/downloads.sh" "${STUB_DOWNLOADS_PORT:-18081}" >"$RUN/downloads.log" 2>&1 </dev/null &
echo $! >"$RUN/downloads.pid"
python3 "$RAIZ/stubs/CnpjWs/cnpj_ws.py" --port "${STUB_CNPJ_PORT:-18082}" >"$RUN/cnpj_ws.log" 2>&1 </dev/null &
echo $! >"$RUN/cnpj_ws.pid"
python3 "$RAIZ/stubs/Licencas/licencas.py" --port "${STUB_LICENCAS_PORT:-18083}" >"$RUN/licencas.log" 2>&1 </dev/null &
echo $! >"$RUN/licencas.pid"
esperar_porta "${STUB_DOWNLOADS_PORT:-18081}" 120
esperar_porta "${STUB_CNPJ_PORT:-18082}" 10
esperar_porta "${STUB_LICENCAS_PORT:-18083}" 10
echo "stand-ins up: downloads 127.0.0.1:${STUB_DOWNLOADS_PORT:-18081}, CNPJ 127.0.0.1:${STUB_CNPJ_PORT:-18082}, licences (refusing) 127.0.0.1:${STUB_LICENCAS_PORT:-18083}"
