#!/usr/bin/env bash
# Starts the local servers the program and its tests talk to, in the background. Idempotent: a
# server whose port already answers is left running. Logs go to ${TMPDIR:-/tmp}/garmeria-*.log.
set -eu
cd "$(dirname "$0")/.."
log=${TMPDIR:-/tmp}
answers() { (exec 3<>"/dev/tcp/127.0.0.1/$1") 2>/dev/null; }
wait_port() { for _ in $(seq 100); do answers "$1" && return 0; sleep 0.2; done; echo "port $1 does not answer" >&2; return 1; }

# Web services activate, bounceinfo, fileupload on 127.0.0.1:8089 and the POP3 server on
# 127.0.0.1:1110 (mailbox "bounces": its sample mails are put back by the build), one host:
# stubs/ServiceHost.
if ! answers 8089; then
  dotnet build stubs/ServiceHost/ServiceHost.vbproj -v q -nologo >/dev/null
  nohup setsid mono stubs/ServiceHost/bin/Debug/net48/ServiceHost.exe >"$log/garmeria-services.log" 2>&1 &
  wait_port 8089 && wait_port 1110
fi
