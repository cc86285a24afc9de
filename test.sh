#!/usr/bin/env bash
# Installs what is needed, builds BelviRix with its tests, and runs every test under Mono as on
# a Japanese Windows. The program's user folders go to a temporary folder.
set -euo pipefail
here=$(cd "$(dirname "$0")" && pwd)
bash "$here/install.sh"
source "$here/services.sh"
dotnet build "$here/002_BelviRix/tests/BelviRix.Tests.vbproj" -nologo -v q -clp:ErrorsOnly
start_services
work=$(mktemp -d)
trap 'rm -rf "$work"' EXIT
export LANG=ja_JP.SJIS MONO_IOMAP=all SystemDrive="$work/drive" XDG_CONFIG_HOME="$work/config"
mkdir -p "$SystemDrive" "$XDG_CONFIG_HOME"
cd "$here/out/test/bin"
status=0
timeout 1800 mono xunit.console.exe BelviRix.Tests.dll -noappdomain -xml "$work/results.xml" "$@" || status=$?
[ -f "$work/results.xml" ] && python3 - "$work/results.xml" <<'PY'
import sys, xml.etree.ElementTree as ET
a = ET.parse(sys.argv[1]).getroot().find('assembly')
print(f"{a.get('passed')} passed, {a.get('failed')} failed, {a.get('skipped')} skipped")
PY
exit $status
