#!/usr/bin/env bash
# Starts CalvaTo: builds it and its stand-ins, starts the SQL Server stand-in (127.0.0.1,14330,
# data kept in .run/sqldata), then the program under Mono from its own working folder
# .run/programa, whose C:\CalvaTo\CalvaTo.txt points at the stand-in. Without a display it runs
# under Xvfb. The stand-ins stop when the program ends.
set -euo pipefail
cd "$(dirname "$0")"
raiz=$(pwd)
dotnet build src/CalvaTo.vbproj -nologo -v q
dotnet build stubs/SqlServer/SqlServer.vbproj -nologo -v q
mkdir -p .run/programa
pids=()
trap 'kill "${pids[@]}" 2>/dev/null || true' EXIT
dotnet stubs/SqlServer/bin/Debug/net10.0/SqlServer.dll --port 14330 --data .run/sqldata --scripts db > .run/sqlserver.log 2>&1 &
pids+=($!)
until (echo > /dev/tcp/127.0.0.1/14330) 2>/dev/null; do sleep 0.5; done
dotnet build stubs/ApiRest/ApiRest.vbproj -nologo -v q
dotnet stubs/ApiRest/bin/Debug/net10.0/ApiRest.dll --port 8091 > .run/apirest.log 2>&1 &
pids+=($!)
dotnet build stubs/Correo/Correo.vbproj -nologo -v q
bash stubs/Correo/certificados.sh .run/correo-cert
OPENSSL_CONF=stubs/Correo/openssl.cnf dotnet stubs/Correo/bin/Debug/net10.0/Correo.dll --port 2525 \
    --dir .run/correo --cert .run/correo-cert/server.crt --key .run/correo-cert/server.key > .run/correo.log 2>&1 &
pids+=($!)
# The stand-in of the e-invoice services and the tax authority (setting ServicioFE), data in .run/serviciosfe.
dotnet build stubs/ServiciosFE/ServiciosFE.vbproj -nologo -v q
dotnet stubs/ServiciosFE/bin/Debug/net10.0/ServiciosFE.dll --port 8093 --data .run/serviciosfe --smtp localhost:2525 > .run/serviciosfe.log 2>&1 &
pids+=($!)
until (echo > /dev/tcp/127.0.0.1/8093) 2>/dev/null; do sleep 0.5; done
bash stubs/Impresora/iniciar.sh
cd .run/programa
[ -f 'C:\CalvaTo\CalvaTo.txt' ] || printf '127.0.0.1,14330;12CON34RES2018;sa;clave;001\n' > 'C:\CalvaTo\CalvaTo.txt'
# Fewer collections: libgdiplus can crash when the finalizer thread frees fonts while the forms
# make others.
export MONO_GC_PARAMS=nursery-size=64m
if [ -n "${DISPLAY:-}" ]; then
    mono "$raiz/src/bin/Debug/net48/CalvaTo.exe"
else
    xvfb-run -a -s "-screen 0 1280x1024x24" mono "$raiz/src/bin/Debug/net48/CalvaTo.exe"
fi
