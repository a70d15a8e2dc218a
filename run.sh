#!/usr/bin/env bash
# Builds and runs the Plataforma Docente on 127.0.0.1.
#   bash run.sh start   builds everything, starts PostgreSQL, the SQL Server stand-in, the PDF service,
#                       the Mono FastCGI host and nginx, prints the address and runs until stopped (Ctrl+C)
#   bash run.sh test    the same on a fresh database, then runs the tests and stops everything
set -euo pipefail
cd "$(dirname "$0")"
ROOT=$PWD
MODE=${1:-start}
RUN=$ROOT/.run/$MODE
PGBIN=/usr/lib/postgresql/15/bin
# PostgreSQL's data lives where the postgres user can reach it, whatever folder holds the checkout.
PGDATA=/var/lib/postgresql/plataformadocente-$MODE
URL=http://127.0.0.1:8080/

instalar() {
    local faltan=()
    for p in mono-devel mono-fastcgi-server4 nginx-light postgresql libreoffice-writer-nogui poppler-utils; do
        dpkg -s "$p" >/dev/null 2>&1 || faltan+=("$p")
    done
    if [ ${#faltan[@]} -gt 0 ]; then
        apt-get update -q
        DEBIAN_FRONTEND=noninteractive apt-get install -y -q "${faltan[@]}"
    fi
}

compilar() {
    dotnet build src/PlataformaDocente.vbproj -nologo -v q
    dotnet build stubs/SqlServer/SqlServer.vbproj -nologo -v q -o "$ROOT/.run/bin/SqlServer"
    dotnet build stubs/PdfService/PdfService.vbproj -nologo -v q -o "$ROOT/.run/bin/PdfService"
    if [ "$MODE" = test ]; then dotnet build tests/PlataformaDocente.Tests -nologo -v q; fi
}

postgres_ejecuta() {
    (cd / && su postgres -c "$1")
}

esperar_puerto() {
    for _ in $(seq 1 120); do
        (exec 3<>"/dev/tcp/127.0.0.1/$1") 2>/dev/null && return 0
        sleep 1
    done
    echo "nothing answers on port $1" >&2
    return 1
}

detener() {
    set +e
    [ -f "$RUN/nginx.pid" ] && nginx -c "$RUN/nginx.conf" -p "$RUN" -s stop 2>/dev/null
    for p in mono pdf sqlserver; do
        [ -f "$RUN/$p.pid" ] && kill "$(cat "$RUN/$p.pid")" 2>/dev/null
        rm -f "$RUN/$p.pid"
    done
    [ -d "$PGDATA" ] && postgres_ejecuta "$PGBIN/pg_ctl -D '$PGDATA' -m fast stop" >/dev/null 2>&1
    set -e
}

iniciar() {
    if [ "$MODE" = test ]; then rm -rf "$RUN" "$PGDATA"; fi
    mkdir -p "$RUN"
    for d in Documentos Descargas Informes Resoluciones PDF/AE/Temp PDF/PF/Temp PDF/COPIA/temp; do
        mkdir -p "src/App_Data/$d"
    done

    # PostgreSQL, behind the SQL Server stand-in
    if [ ! -d "$PGDATA" ]; then
        install -d -o postgres "$PGDATA"
        postgres_ejecuta "$PGBIN/initdb -D '$PGDATA' -A trust -U postgres" >/dev/null
    fi
    postgres_ejecuta "$PGBIN/pg_ctl -D '$PGDATA' -l '$PGDATA/server.log' -w \
        -o '-p 54329 -k $PGDATA -c listen_addresses=127.0.0.1' start" >/dev/null

    dotnet "$ROOT/.run/bin/SqlServer/SqlServer.dll" >"$RUN/sqlserver.log" 2>&1 &
    echo $! >"$RUN/sqlserver.pid"
    esperar_puerto 14330

    dotnet "$ROOT/.run/bin/PdfService/PdfService.dll" "$ROOT/src" >"$RUN/pdf.log" 2>&1 &
    echo $! >"$RUN/pdf.pid"

    (cd src && MONO_IOMAP=all exec fastcgi-mono-server4 /applications=/:"$ROOT/src" \
        /socket=tcp:127.0.0.1:9000 >"$RUN/mono.log" 2>&1) &
    echo $! >"$RUN/mono.pid"
    esperar_puerto 9000

    cat >"$RUN/nginx.conf" <<CONF
pid $RUN/nginx.pid;
error_log $RUN/nginx-error.log;
events {}
http {
    access_log $RUN/nginx-access.log;
    client_body_temp_path $RUN;
    client_max_body_size 20m;
    server {
        listen 127.0.0.1:8080;
        location / {
            include /etc/nginx/fastcgi_params;
            fastcgi_param PATH_INFO "";
            fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
            fastcgi_read_timeout 300;
            fastcgi_pass 127.0.0.1:9000;
        }
    }
}
CONF
    nginx -c "$RUN/nginx.conf" -p "$RUN"
    esperar_puerto 8080
    curl -s -o /dev/null "$URL" || true
}

instalar
compilar
trap detener EXIT
trap 'exit 130' INT TERM
detener
iniciar

if [ "$MODE" = test ]; then
    runner=$(find "$(dotnet nuget locals global-packages -l | sed 's/^[^:]*: //')" \
        -path '*xunit.runner.console/2.9.3/tools/net48/xunit.console.exe' | head -n 1)
    set +e
    PD_URL=$URL mono "$runner" tests/PlataformaDocente.Tests/bin/Debug/net48/PlataformaDocente.Tests.dll \
        -noshadow -xml "$RUN/results.xml"
    status=$?
    set -e
    python3 - "$RUN/results.xml" <<'PY'
import sys, xml.etree.ElementTree as ET
a = ET.parse(sys.argv[1]).getroot().find('assembly')
print(f"{a.get('passed')} passed, {a.get('failed')} failed, {a.get('skipped')} skipped")
PY
    exit $status
fi

echo "Plataforma Docente: $URL"
wait
