#!/usr/bin/env bash
# Builds CalvaTo, its stand-ins and its tests, and runs the tests under Mono and Xvfb (arguments
# go to the xunit console, e.g. -class CalvaTo.Tests.VentasTests).
set -euo pipefail
cd "$(dirname "$0")"
dotnet build tests/Tests.vbproj -nologo -v q
# The SQL Server stand-in (stubs/SqlServer) on 127.0.0.1,14330, with fresh catalogs from db/.
dotnet build stubs/SqlServer/SqlServer.vbproj -nologo -v q
mkdir -p .run
# Port 14330, or a free one when another run holds it (the tests read CALVATO_SQL_PORT).
export CALVATO_SQL_PORT=14330
if (echo > /dev/tcp/127.0.0.1/14330) 2>/dev/null; then
    CALVATO_SQL_PORT=$(python3 -c 'import socket; s = socket.socket(); s.bind(("127.0.0.1", 0)); print(s.getsockname()[1])')
fi
raiz=$(pwd)
sqlpid= apipid= smtppid= fepid=
trap 'kill $sqlpid $apipid $smtppid $fepid 2>/dev/null || true' EXIT
# Waits until the stand-in of that process answers on its port; shows its log if it ended.
esperar() {
    until (echo > /dev/tcp/127.0.0.1/$2) 2>/dev/null; do
        kill -0 $1 2>/dev/null || { cat "$3"; exit 1; }
        sleep 0.5
    done
}
iniciar_sql() {
    rm -rf "$raiz/.run/sqldata"
    dotnet "$raiz/stubs/SqlServer/bin/Debug/net10.0/SqlServer.dll" --port $CALVATO_SQL_PORT --data "$raiz/.run/sqldata" --scripts "$raiz/db" > "$raiz/.run/sqlserver.log" 2>&1 &
    sqlpid=$!
    esperar $sqlpid $CALVATO_SQL_PORT "$raiz/.run/sqlserver.log"
}
iniciar_sql
# The vendor's REST API stand-in (stubs/ApiRest), the AI assistant's back end, on 127.0.0.1:8091
# or a free port when another run holds it (the tests read CALVATO_API_PORT).
dotnet build stubs/ApiRest/ApiRest.vbproj -nologo -v q
export CALVATO_API_PORT=8091
if (echo > /dev/tcp/127.0.0.1/8091) 2>/dev/null; then
    CALVATO_API_PORT=$(python3 -c 'import socket; s = socket.socket(); s.bind(("127.0.0.1", 0)); print(s.getsockname()[1])')
fi
dotnet stubs/ApiRest/bin/Debug/net10.0/ApiRest.dll --port $CALVATO_API_PORT > .run/apirest.log 2>&1 &
apipid=$!
esperar $apipid $CALVATO_API_PORT .run/apirest.log
# The mail server stand-in (stubs/Correo): SMTP with STARTTLS on 127.0.0.1:2525 or a free port
# when another run holds it (the tests read CALVATO_SMTP_PORT), its certificate from a local CA
# that this machine trusts; each message is written to .run/correo (CALVATO_CORREO).
dotnet build stubs/Correo/Correo.vbproj -nologo -v q
bash stubs/Correo/certificados.sh .run/correo-cert
rm -rf .run/correo
export CALVATO_CORREO=$(pwd)/.run/correo CALVATO_SMTP_PORT=2525
if (echo > /dev/tcp/127.0.0.1/2525) 2>/dev/null; then
    CALVATO_SMTP_PORT=$(python3 -c 'import socket; s = socket.socket(); s.bind(("127.0.0.1", 0)); print(s.getsockname()[1])')
fi
OPENSSL_CONF=stubs/Correo/openssl.cnf dotnet stubs/Correo/bin/Debug/net10.0/Correo.dll --port $CALVATO_SMTP_PORT \
    --dir .run/correo --cert .run/correo-cert/server.crt --key .run/correo-cert/server.key > .run/correo.log 2>&1 &
smtppid=$!
esperar $smtppid $CALVATO_SMTP_PORT .run/correo.log
# The stand-in of the e-invoice services and the tax authority (stubs/ServiciosFE) on 127.0.0.1:8093,
# or a free port when another run holds it (the generaxml_data stand-in reads CALVATO_SERVICIO_FE);
# it mails the documents' PDFs through the mail server stand-in.
dotnet build stubs/ServiciosFE/ServiciosFE.vbproj -nologo -v q
fepuerto=8093
if (echo > /dev/tcp/127.0.0.1/$fepuerto) 2>/dev/null; then
    fepuerto=$(python3 -c 'import socket; s = socket.socket(); s.bind(("127.0.0.1", 0)); print(s.getsockname()[1])')
fi
export CALVATO_SERVICIO_FE=http://127.0.0.1:$fepuerto/
iniciar_fe() {
    rm -rf "$raiz/.run/serviciosfe"
    dotnet "$raiz/stubs/ServiciosFE/bin/Debug/net10.0/ServiciosFE.dll" --port $fepuerto --data "$raiz/.run/serviciosfe" --smtp localhost:$CALVATO_SMTP_PORT > "$raiz/.run/serviciosfe.log" 2>&1 &
    fepid=$!
    esperar $fepid $fepuerto "$raiz/.run/serviciosfe.log"
}
iniciar_fe
bash stubs/Impresora/iniciar.sh
cd tests/bin/Debug/net48
# A larger nursery means fewer collections, so the finalizer thread frees fonts less often while
# the forms make others (libgdiplus can crash on that race). A crash ends Mono at once instead of
# hanging in gdb's backtrace; a run that Mono itself ends by a crash (signal, or a hang) is run
# once more, from fresh catalogs and documents of the stand-ins.
export MONO_GC_PARAMS=nursery-size=64m MONO_DEBUG=no-gdb-backtrace
pruebas() {
    timeout -k 10 900 xvfb-run -a -s "-screen 0 1280x1024x24" \
        mono ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe Tests.dll -parallel none "$@"
}
estado=0
pruebas "$@" || estado=$?
if [ $estado -ge 124 ]; then
    echo "The test run ended by a crash of Mono (status $estado): running it again."
    kill $sqlpid $fepid; wait $sqlpid $fepid 2>/dev/null || true
    iniciar_sql
    iniciar_fe
    estado=0
    pruebas "$@" || estado=$?
fi
exit $estado
