#!/usr/bin/env bash
# Builds everything and runs the xunit tests under Mono with a virtual X display; ends with the
# plain line "N passed, N failed" read from xunit's XML result.
set -u
export LANG=pt_PT.UTF-8 MONO_IOMAP=all
cd "$(dirname "$0")/.."
dotnet build CentralMatriculas.slnx -nologo -v q -clp:ErrorsOnly || { echo "0 passed, 1 failed"; exit 1; }
xml="$(mktemp -t xunit-XXXXXX.xml)"
pkgs="$(dotnet nuget locals global-packages --list | sed 's/^global-packages: //; s:/*$::')"
timeout 2400 xvfb-run -a -s "-screen 0 1280x1024x24" mono "$pkgs/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe" \
  tests/bin/Debug/net48/Tests.dll -noshadow -parallel none -xml "$xml" "$@"
rc=$?
read -r p f < <(grep -o '<assembly [^>]*>' "$xml" 2>/dev/null \
  | sed -E 's/.* passed="([0-9]+)" failed="([0-9]+)".*/\1 \2/' | awk '{p+=$1; f+=$2} END {print p+0, f+0}')
rm -f "$xml"
if [ $((p + f)) -eq 0 ]; then echo "0 passed, 1 failed"; exit 1; fi
echo "$p passed, $f failed"
exit $rc
