#!/usr/bin/env bash
# Starts BelviRix as on a Japanese Windows: bash start.sh [file.xtx]
# Installs what is missing (install.sh) and builds first when out/bin holds no build.
# SystemDrive (the message folders) defaults to ~/BelviRixDrive.
set -euo pipefail
here=$(cd "$(dirname "$0")" && pwd)
bash "$here/install.sh"
source "$here/services.sh"
[ -f "$here/out/bin/BelviRix.exe" ] || dotnet build "$here/002_BelviRix/src/BelviRix.vbproj" -nologo -v q -clp:ErrorsOnly
start_services
export LANG=ja_JP.SJIS MONO_IOMAP=all SystemDrive="${SystemDrive:-$HOME/BelviRixDrive}"
mkdir -p "$SystemDrive"
args=()
[ $# -gt 0 ] && args=("$(realpath "$1")")
cd "$here/out/bin" && exec mono BelviRix.exe "${args[@]}"
