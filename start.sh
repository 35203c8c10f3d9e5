#!/usr/bin/env bash
# Starts the program as its users start it: builds the school databases from stubs/db when they are missing,
# starts the central server's replacement (stubs/Central) on 127.0.0.1:8765 with its seed store, and runs
# CentralMatriculas.exe under Mono (on the current display, or under Xvfb where there is none).
set -eu
cd "$(dirname "$0")"
dotnet build CentralMatriculas.slnx -nologo -v q -clp:ErrorsOnly
app=src/bin/Debug/net48
bash stubs/db/criar.sh "$app/data"
[ -f "$app/data/central.json" ] || cp stubs/Central/seed.json "$app/data/central.json"
export MONO_IOMAP=all LANG=pt_PT.UTF-8
mono stubs/Central/bin/Debug/net48/Central.exe 8765 "$app/data/central.json" &
central=$!
trap 'kill $central 2>/dev/null' EXIT
sleep 1
cd "$app"
if [ -n "${DISPLAY:-}" ]; then mono CentralMatriculas.exe; else xvfb-run -a -s "-screen 0 1280x1024x24" mono CentralMatriculas.exe; fi
