#!/usr/bin/env bash
# Builds Autologon and starts it under Mono from its output folder, where it reads Autologon.ini
# and writes Autologon.log. Arguments go to the program (-silent, -s).
# Mono names every process it runs after its own binary, so the runtime is copied there under the
# program's name: a second start then finds the first one by name, as on Windows.
set -e
cd "$(dirname "$0")"
dotnet build src -c Release -v q --nologo
bash stubs/winlogon-key.sh
cd src/bin/Release/net48
[ -x Autologon ] || cp "$(readlink -f "$(command -v mono)")" Autologon
exec ./Autologon Autologon.exe "$@"
