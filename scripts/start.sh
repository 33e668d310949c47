#!/usr/bin/env bash
# Starts what a run needs on this machine.
#   start.sh deps      MariaDB with db/ loaded, the SQL Server stand-in, the SMTP stand-in
#   start.sh web       deps, then the web site on http://127.0.0.1:8080/Lanmetec/login.aspx
#   start.sh service   deps, then the service under mono-service
set -u
cd "$(dirname "$0")/.."
export MONO_IOMAP=all
what=${1:-deps}

start_deps() {
  : # filled by the database, SQL Server stand-in and SMTP stand-in parts
}

case "$what" in
  deps) start_deps ;;
  web) start_deps && echo "web site: not yet" ;;
  service) start_deps && echo "service: not yet" ;;
  *) echo "usage: start.sh deps|web|service"; exit 2 ;;
esac
