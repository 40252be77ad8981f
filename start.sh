#!/usr/bin/env bash
# Builds the program and the site controller stand-in, starts the stand-in on
# https://127.0.0.1:${SITE_CONTROLLER_PORT:-8443}/, then the program (arguments go to it, e.g. -debug).
set -e
cd "$(dirname "$0")"
port=${SITE_CONTROLLER_PORT:-8443}
dotnet build -nologo -v q src/ImportExportUtility.vbproj
dotnet build -nologo -v q stubs/SiteController/SiteController.vbproj
mono stubs/SiteController/bin/Debug/net48/SiteController.exe "$port" &
sc=$!
trap "kill $sc 2>/dev/null" EXIT
for i in $(seq 50); do (exec 3<>/dev/tcp/127.0.0.1/$port) 2>/dev/null && break; sleep 0.2; done
PATH="$PWD/stubs:$PATH" MONO_IOMAP=all mono src/bin/Debug/net48/ImportExportUtility.exe "$@"
