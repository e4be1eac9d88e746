#!/bin/bash
# Builds Valdefen and starts it under Mono, with the web stand-in (stubs/) beside it on port 8080
# and a PDF printer for printing and print preview.
cd "$(dirname "$0")"
dotnet build src -nologo -v q || exit 1
dotnet build stubs -nologo -v q || exit 1
if ! lpstat -d 2>/dev/null | grep -q PDF; then
  pgrep -x cupsd >/dev/null || cupsd
  sleep 1
  lpadmin -p PDF -v cups-pdf:/ -E -P /usr/share/ppd/cups-pdf/CUPS-PDF_opt.ppd && lpadmin -d PDF
fi
mkdir -p stubdata
if ! pgrep -f ValdefenServer.exe >/dev/null; then
  mono stubs/bin/Debug/net48/ValdefenServer.exe 8080 stubdata >> stubdata/server.log 2>&1 &
fi
MONO_IOMAP=all exec mono src/bin/Debug/net48/Valdefen.exe
