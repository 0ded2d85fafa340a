#!/bin/sh
# Builds the three parts and runs every test under Mono, with the stand-ins of stubs/ and a
# virtual display for the Windows Forms types.
set -e
. "$(cd "$(dirname "$0")" && pwd)/stubs/entorno.sh"
cd "$(dirname "$0")"
exec xvfb-run -a dotnet test ConvertidorXML.sln "$@"
