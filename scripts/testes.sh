#!/usr/bin/env bash
# Compila tudo e corre os testes (xunit em Mono, janelas em Xvfb).
cd "$(dirname "$0")/.."
source scripts/ambiente.sh
dotnet build Etiquetas.slnx -nologo -v q || exit 1
RUNNER=$(ls -d ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48)/xunit.console.exe
timeout 1200 mono "$RUNNER" tests/bin/Debug/net48/Testes.dll -noappdomain -parallel none | tee /tmp/testes.log
rc=${PIPESTATUS[0]}
# linha final no formato "N passed, N failed"
sed -n 's/.*Total: \([0-9]*\), Errors: \([0-9]*\), Failed: \([0-9]*\), Skipped: \([0-9]*\).*/\1 \2 \3 \4/p' /tmp/testes.log |
  awk '{print "Testes: " $1-$2-$3-$4 " passed, " $2+$3 " failed, " $4 " skipped"}'
exit $rc
