#!/bin/sh
# Builds ConvertidorXML and starts it under Mono with the stand-ins of stubs/ (needs a display:
# run it inside xvfb-run -a when there is none).
set -e
. "$(cd "$(dirname "$0")" && pwd)/stubs/entorno.sh"
cd "$(dirname "$0")"
dotnet build 001_ConvertidorXML/src/ConvertidorXML.vbproj -nologo -v q
cd 001_ConvertidorXML/src/bin/Debug/net48
exec mono ConvertidorXML.exe "$@"
