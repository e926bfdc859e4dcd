#!/usr/bin/env bash
# Stand-in for the installer's download host: serves, on 127.0.0.1:$1 (default 18081), the folder
# arquivos/ with the files the installer downloads, built from the repo:
#   JOIN.exe - the ERP's program: the stand-in of stubs/Join;
#   Join.zip - what the installer extracts into C:\JOIN\DEBUG: DADOS/BANCO.mdb, the template database
#              made from schema/BANCO.sql by schema/CriarBanco, with the rows of dados.sql, and join.exe
#              (stubs/Join again).
# Runs in the foreground until stopped. Needs dotnet, mono and python3.
set -euo pipefail
RAIZ=$(cd "$(dirname "$0")/../.." && pwd)
PORTA=${1:-18081}
PASTA=${STUB_DOWNLOADS_DIR:-/tmp/stubs-downloads}
for projeto in stubs/Join/Join.vbproj schema/CriarBanco.vbproj; do
  dotnet build -v q -nologo "$RAIZ/$projeto" >/dev/null
done
rm -rf "$PASTA" && mkdir -p "$PASTA/arquivos"
cp "$RAIZ/stubs/Join/bin/Debug/net48/JOIN.exe" "$PASTA/arquivos/JOIN.exe"
mono "$RAIZ/schema/bin/Debug/net48/CriarBanco.exe" "$RAIZ/schema/BANCO.sql" "$PASTA/BANCO.mdb"
python3 - "$RAIZ" "$PASTA" <<'PY'
import os, sqlite3, sys, zipfile
raiz, pasta = sys.argv[1:]
banco = os.path.join(pasta, 'BANCO.mdb')
with sqlite3.connect(banco) as c:
    c.executescript(open(os.path.join(raiz, 'stubs/Downloads/dados.sql'), encoding='utf-8').read())
with zipfile.ZipFile(os.path.join(pasta, 'arquivos', 'Join.zip'), 'w', zipfile.ZIP_DEFLATED) as z:
    z.write(banco, 'DADOS/BANCO.mdb')
    z.write(os.path.join(pasta, 'arquivos', 'JOIN.exe'), 'join.exe')
PY
exec python3 -m http.server "$PORTA" --bind 127.0.0.1 --directory "$PASTA"
