# Sets up the stand-ins of this folder for the Windows host; sourced by iniciar.sh and pruebas.sh.
# Backslash paths (MONO_IOMAP), the logs' folder (Temp), the emulated registry, Notepad.exe on
# PATH, and the regional settings of the program's users (Costa Rica), with their ANSI code page,
# which Mono takes from the locale's charset for Encoding.Default.
stubs=$(cd "$(dirname "$0")/stubs" && pwd)
export MONO_IOMAP=all
export Temp="${Temp:-${TMPDIR:-/tmp}}"
export MONO_REGISTRY_PATH="$stubs/registry"
export PATH="$stubs:$PATH"
export LC_ALL=es_CR.ISO-8859-1
