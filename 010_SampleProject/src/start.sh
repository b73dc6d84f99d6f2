#!/usr/bin/env bash
# Starts the main program (bin/Debug/Project1.exe) under Mono, with what Windows would provide:
#   MONO_IOMAP=all   the program's paths use backslashes
#   AppData          the folder %AppData% names (the program's data folder lives under it)
#   ODBCSYSINI       the odbcinst.ini that registers the .XLS ODBC driver stand-in (stubs/native)
#   PARAMETER_CONVERTER  the Tool menu's entry of INI\PANATERM.INI
# and, once, the install step that writes the registry values the start checks read
# (stubs/install/install.sh; it writes Mono's machine registry, so it needs root the first time).
# Usage: [xvfb-run -a] 010_SampleProject/src/start.sh
set -euo pipefail
here="$(cd "$(dirname "$0")" && pwd)"
root="$(cd "$here/../.." && pwd)"
exe="$here/bin/Debug/Project1.exe"
make -s -C "$root/stubs/native"
if [ ! -f "${MONO_REGISTRY_PATH:-/etc/mono/registry}/LocalMachine/software/microsoft/dataaccess/values.xml" ]; then
  bash "$root/stubs/install/install.sh"
fi
export MONO_IOMAP=all
export AppData="${AppData:-${XDG_CONFIG_HOME:-$HOME/.config}}"
export ODBCSYSINI="$root/stubs/native/bin"
export PARAMETER_CONVERTER="$root/011_ParameterConverter/src/bin/Debug/ParameterConverter.exe"
mkdir -p "$AppData"
cd "$here/bin/Debug"
exec mono "$exe" "$@"
