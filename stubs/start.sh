#!/usr/bin/env bash
# Starts, on 127.0.0.1 only, the stand-ins for the hosts TellaRia (014) talks to:
#   - MariaDB for the vendor's MySQL server: port $STUB_MYSQL_PORT (13306), database $STUB_MYSQL_DB,
#     user $STUB_MYSQL_USER / $STUB_MYSQL_PASSWORD, local_infile on, schema 014_TellaRia/mysql/schema.sql;
#   - stubs/AppApi/app_api.py for the vendor's app data API and Supabase REST: port $STUB_HTTP_PORT (18080);
#   - stubs/SmtpSink/smtp_sink.py for the SMTP server: port $STUB_SMTP_PORT (18025), STARTTLS with a
#     self-signed certificate for 127.0.0.1, each message written to $STUB_SMTP_DIR.
# Needs Debian's mariadb-server, python3 and openssl. "stubs/start.sh stop" stops all three.
set -euo pipefail
RAIZ=$(cd "$(dirname "$0")/.." && pwd)
RUN=${STUB_RUN_DIR:-/tmp/stubs-run}
MYSQL_PORT=${STUB_MYSQL_PORT:-13306}
HTTP_PORT=${STUB_HTTP_PORT:-18080}
SMTP_PORT=${STUB_SMTP_PORT:-18025}
SMTP_DIR=${STUB_SMTP_DIR:-/tmp/stubs-smtp}
DB=${STUB_MYSQL_DB:-sinc_join}
USUARIO=${STUB_MYSQL_USER:-sinc}
SENHA=${STUB_MYSQL_PASSWORD:-sinc}

parar() {
  for nome in app_api smtp_sink mariadb; do
    if [ -f "$RUN/$nome.pid" ]; then
      pid=$(cat "$RUN/$nome.pid")
      kill "$pid" 2>/dev/null || true
      for _ in $(seq 1 300); do kill -0 "$pid" 2>/dev/null || break; sleep 0.1; done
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
mkdir -p "$RUN" "$SMTP_DIR"

# MariaDB, in a data folder of its own
if [ ! -d "$RUN/mysql/mysql" ]; then
  mariadb-install-db --user=root --datadir="$RUN/mysql" --auth-root-authentication-method=socket >"$RUN/mariadb-install.log" 2>&1
fi
mariadbd --user=root --datadir="$RUN/mysql" --socket="$RUN/mysql.sock" --pid-file="$RUN/mariadb.pid" \
  --bind-address=127.0.0.1 --port="$MYSQL_PORT" --local-infile=1 --skip-log-bin >"$RUN/mariadb.log" 2>&1 </dev/null &
esperar_porta "$MYSQL_PORT" 60
mariadb --socket="$RUN/mysql.sock" -uroot <<SQL
CREATE DATABASE IF NOT EXISTS \`$DB\`;
CREATE USER IF NOT EXISTS '$USUARIO'@'127.0.0.1' IDENTIFIED BY '$SENHA';
CREATE USER IF NOT EXISTS '$USUARIO'@'localhost' IDENTIFIED BY '$SENHA';
GRANT ALL ON \`$DB\`.* TO '$USUARIO'@'127.0.0.1', '$USUARIO'@'localhost';
SQL
mariadb --socket="$RUN/mysql.sock" -uroot "$DB" <"$RAIZ/014_TellaRia/mysql/schema.sql"

# app data API / Supabase REST
python3 "$RAIZ/stubs/AppApi/app_api.py" --port "$HTTP_PORT" >"$RUN/app_api.log" 2>&1 </dev/null &
echo $! >"$RUN/app_api.pid"

# SMTP sink with STARTTLS
if [ ! -f "$RUN/smtp.pem" ]; then
  openssl req -x509 -newkey rsa:2048 -nodes -days 3650 -subj /CN=127.0.0.1 \
    -keyout "$RUN/smtp.key" -out "$RUN/smtp.pem" >/dev/null 2>&1
fi
python3 "$RAIZ/stubs/SmtpSink/smtp_sink.py" --port "$SMTP_PORT" --dir "$SMTP_DIR" \
  --cert "$RUN/smtp.pem" --key "$RUN/smtp.key" >"$RUN/smtp_sink.log" 2>&1 </dev/null &
echo $! >"$RUN/smtp_sink.pid"

esperar_porta "$HTTP_PORT" 10
esperar_porta "$SMTP_PORT" 10
echo "stand-ins up: MariaDB 127.0.0.1:$MYSQL_PORT ($DB), app API 127.0.0.1:$HTTP_PORT, SMTP sink 127.0.0.1:$SMTP_PORT -> $SMTP_DIR"
