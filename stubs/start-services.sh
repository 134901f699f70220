#!/usr/bin/env bash
# Starts the real local services the program's jobs and the tests use. Idempotent: a service
# already running is left as it is. Run as root (it writes /etc and starts daemons).
set -u
cd "$(dirname "$0")/.."
log=${TMPDIR:-/tmp}
answers() { (exec 3<>"/dev/tcp/127.0.0.1/$1") 2>/dev/null; }
wait_port() { for _ in $(seq 100); do answers "$1" && return 0; sleep 0.2; done; echo "port $1 does not answer" >&2; return 1; }

# MariaDB (recipients from a database, job G8): the server on 127.0.0.1, a database garmeria
# with a sample table contacts (Name, Email), and the ODBC DSN "garmeria" for it. The DSN sets
# SQL_MODE=MSSQL so that the program's [table] quoting is understood.
if ! mariadb-admin ping >/dev/null 2>&1; then
  mkdir -p /run/mysqld; chown mysql /run/mysqld
  (mariadbd --user=mysql --bind-address=127.0.0.1 >/tmp/mariadbd.log 2>&1 &)
  for i in $(seq 60); do mariadb-admin ping >/dev/null 2>&1 && break; sleep 0.5; done
fi
mariadb <<'SQL'
CREATE DATABASE IF NOT EXISTS garmeria;
CREATE USER IF NOT EXISTS 'garmeria'@'localhost' IDENTIFIED BY 'garmeria';
GRANT ALL ON garmeria.* TO 'garmeria'@'localhost';
CREATE TABLE IF NOT EXISTS garmeria.contacts (Name VARCHAR(100), Email VARCHAR(200));
INSERT INTO garmeria.contacts SELECT * FROM (SELECT 'Alice Archer', 'alice@example.com' UNION ALL
  SELECT 'Bob Baker', 'bob@example.org' UNION ALL SELECT 'Carol Alden', 'carol@example.net') s
  WHERE NOT EXISTS (SELECT 1 FROM garmeria.contacts);
SQL
grep -q '^\[garmeria\]' /etc/odbc.ini 2>/dev/null || cat >>/etc/odbc.ini <<'INI'
[garmeria]
Driver=MariaDB Unicode
Server=localhost
Database=garmeria
User=garmeria
Password=garmeria
InitStmt=SET SQL_MODE='MSSQL'
INI

# Web services activate, bounceinfo, fileupload on 127.0.0.1:8089 and the POP3 server on
# 127.0.0.1:1110 (mailbox "bounces": its sample mails are put back by the build), one host:
# stubs/ServiceHost.
if ! answers 8089; then
  dotnet build stubs/ServiceHost/ServiceHost.vbproj -v q -nologo >/dev/null
  nohup setsid mono stubs/ServiceHost/bin/Debug/net48/ServiceHost.exe >"$log/garmeria-services.log" 2>&1 &
  wait_port 8089 && wait_port 1110
fi

# SMTP (send and preview a mailing, jobs G11 and G13): Python's debugging server on
# 127.0.0.1:2525 takes every mail and prints it to its log.
if ! answers 2525; then
  nohup setsid /usr/bin/python3 -u -m smtpd -n -c DebuggingServer 127.0.0.1:2525 >"$log/garmeria-smtp.log" 2>&1 &
  wait_port 2525
fi
