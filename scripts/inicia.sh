#!/usr/bin/env bash
# Arranca o programa: o substituto do SQL Server com os dados do Sage 100C (porta 14330, registo em
# /tmp/sqlserver.log), a fila CUPS e o ecrã EtiquetaSimples, ou EtiquetaPorDocumento com "documento".
cd "$(dirname "$0")/.."
source scripts/ambiente.sh
dotnet build Etiquetas.slnx -nologo -v q >/dev/null || exit 1
if ! (exec 3<>/dev/tcp/127.0.0.1/14330) 2>/dev/null; then
  mono stubs/SqlServer/bin/Debug/net48/SqlServer.exe 14330 EtiqPrint/isi_Etiquetas.sql stubs/SqlServer/sage100c.sql 2>>/tmp/sqlserver.log &
  sleep 2
fi
# corre na pasta stubs, cuja pasta mapas tem o modelo de etiqueta
cd stubs
LANG=pt_PT.UTF-8 exec mono ../etiqRaldeTia/src/bin/Debug/net48/etiqRaldeTia.exe "$PWD/../etiqRaldeTia/etiqRaldeTia.ini" "$@"
