#!/usr/bin/env bash
# Starts ScanGW on this machine with the stand-ins it needs (see README.md):
#   ./start.sh                 the configuration program (needs a display)
#   ./start.sh interactive     the console test
#   ./start.sh NAME </dev/null the service run of service NAME, as the service manager starts it
here="$(cd "$(dirname "$0")" && pwd)"
export SCANGW_HOME="${SCANGW_HOME:-$HOME/.scangw}"
export SCANGW_SERVICES="${SCANGW_SERVICES:-$SCANGW_HOME/services}"
export MONO_EVENTLOG_TYPE="${MONO_EVENTLOG_TYPE:-local:$SCANGW_HOME/eventlog}"
export MONO_IOMAP=all
export SAP_WS_JOURNAL="${SAP_WS_JOURNAL:-$SCANGW_HOME/sap-ws-journal.txt}" SAP_RFC_JOURNAL="${SAP_RFC_JOURNAL:-$SCANGW_HOME/sap-rfc-journal.txt}"
export PATH="$here/stubs/bin:$PATH"
mkdir -p "$SCANGW_HOME" "$SCANGW_SERVICES"
[ -f "$here/ScanGW/bin/Debug/net48/ScanGW.exe" ] || dotnet build "$here/ScanGW.slnx" -v q >&2 || exit 1
listening() { (echo > "/dev/tcp/127.0.0.1/$1") 2>/dev/null; }
if ! listening "${KEYENCE_READER_PORT:-9003}"; then
  nohup dotnet "$here/stubs/KeyenceReader/bin/Debug/net10.0/KeyenceReader.dll" </dev/null >>"$SCANGW_HOME/reader.log" 2>&1 &
fi
if ! listening 8002; then
  nohup dotnet "$here/stubs/SapWebService/bin/Debug/net10.0/SapWebService.dll" </dev/null >>"$SCANGW_HOME/sap-ws.log" 2>&1 &
fi
for i in $(seq 50); do listening "${KEYENCE_READER_PORT:-9003}" && listening 8002 && break; sleep 0.2; done
exec mono "$here/ScanGW/bin/Debug/net48/ScanGW.exe" "$@"
