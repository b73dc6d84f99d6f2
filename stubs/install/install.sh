#!/usr/bin/env bash
# Install step for the main program under Mono, done once as a Windows installer would:
# writes the .NET Framework 4.8 and Data Access registry values that its start checks read.
set -euo pipefail
here="$(cd "$(dirname "$0")" && pwd)"
tmp="$(mktemp -d)"
mcs -nologo -out:"$tmp/InstallRegistry.exe" "$here/InstallRegistry.cs"
mono "$tmp/InstallRegistry.exe"
rm -rf "$tmp"
