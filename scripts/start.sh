#!/usr/bin/env bash
# Starts what a run needs on this machine.
#   start.sh deps      MariaDB (db/ loaded into a new database lanmetec; one that is there keeps its data; DB_FRESH=1
#                      loads it afresh), the SQL Server stand-in, the SMTP stand-in
#   start.sh web       deps, then the web site on http://127.0.0.1:8080/Lanmetec/login.aspx
#   start.sh service   deps, then the service under mono-service
set -u
cd "$(dirname "$0")/.."
export MONO_IOMAP=all
what=${1:-deps}

# True once something answers on 127.0.0.1:$1, trying for up to $2 seconds.
port_up() {
  local i
  for ((i = 0; i < ${2:-1}; i++)); do (echo > "/dev/tcp/127.0.0.1/$1") 2>/dev/null && return 0; sleep 1; done
  return 1
}

# MariaDB with db/ loaded where the database is new (or DB_FRESH=1), the SQL Server stand-in on 1433 and the SMTP stand-in on 2525; skips what runs.
start_deps() {
  mkdir -p .run
  [ -x /usr/sbin/mariadbd ] || apt-get install -y -qq mariadb-server >/dev/null || return 1
  local cnf=/etc/mysql/mariadb.conf.d/99-lanmetec.cnf f u
  [ -f $cnf ] || printf '[mysqld]\nlower_case_table_names=1\nbind-address=127.0.0.1\nport=3306\n' > $cnf
  port_up 3306 || service mariadb start >/dev/null || return 1
  [ "$(mysql -Nse 'SELECT @@lower_case_table_names')" = 1 ] || service mariadb restart >/dev/null || return 1
  port_up 3306 30 || { echo "MariaDB does not answer" >&2; return 1; }
  # The DSN wizard's "SQL Server" driver is, on this machine, the MariaDB ODBC driver (README).
  odbcinst -q -d -n "SQL Server" >/dev/null 2>&1 || printf '[SQL Server]\nDriver=libmaodbc.so\n' | odbcinst -i -d -r >/dev/null
  local load=1
  [ "${DB_FRESH:-}" != 1 ] && [ -n "$(mysql -Nse "SHOW DATABASES LIKE 'lanmetec'")" ] && load=0
  { [ $load = 1 ] && echo "DROP DATABASE IF EXISTS lanmetec; CREATE DATABASE lanmetec CHARACTER SET utf8mb4;"
    for u in "'lanmetec'@'localhost'" "'lanmetec'@'127.0.0.1'"; do
      echo "CREATE USER IF NOT EXISTS $u IDENTIFIED BY 'lanmetec'; GRANT ALL ON lanmetec.* TO $u; GRANT SELECT ON master.* TO $u;"
    done; } | mysql || return 1
  mysql < stubs/SqlServer/master.sql || return 1
  [ $load = 1 ] && : > .run/db-load.log && for f in db/schema.sql db/procs_*.sql db/seed.sql; do
    [ -f "$f" ] || continue
    mysql --force lanmetec < "$f" >> .run/db-load.log 2>&1 || echo "db: errors loading $f (see .run/db-load.log)" >&2
  done
  # The stand-in is started again when its build is newer than the running one.
  local dll=stubs/SqlServer/bin/Debug/SqlServerStandIn.dll pid
  [ -f $dll ] || dotnet build stubs/SqlServer/SqlServerStandIn.vbproj -nologo -v q -clp:ErrorsOnly >/dev/null || return 1
  pid=$(cat .run/sqlserver.pid 2>/dev/null)
  if [ -n "$pid" ] && kill -0 "$pid" 2>/dev/null && [ $dll -nt .run/sqlserver.pid ]; then kill "$pid"; sleep 1; fi
  if ! port_up 1433; then
    setsid nohup dotnet $dll > .run/sqlserver.log 2>&1 &
    echo $! > .run/sqlserver.pid
    port_up 1433 30 || { echo "SQL Server stand-in does not answer (see .run/sqlserver.log)" >&2; return 1; }
  fi
  if ! port_up 2525; then
    setsid nohup python3 -u -W ignore -m smtpd -n -c DebuggingServer 127.0.0.1:2525 >> .run/smtp.log 2>&1 &
    port_up 2525 10 || { echo "SMTP stand-in does not answer" >&2; return 1; }
  fi
}

# The service (126) under mono-service with the settings of scripts/service-settings.sh; its event log entries are
# files under .run/eventlog. Stop it with: kill $(cat .run/service.lock)
start_service() {
  source scripts/service-settings.sh
  export MONO_EVENTLOG_TYPE=local:$PWD/.run/eventlog
  local exe=MMService/src/bin/Debug/MMService.exe
  [ -f $exe ] || dotnet build MMService/src/MMService.vbproj -nologo -v q -clp:ErrorsOnly >/dev/null || return 1
  [ -f .run/service.lock ] && kill -0 "$(cat .run/service.lock)" 2>/dev/null && { echo "service: already running"; return 0; }
  mono-service -l:$PWD/.run/service.lock -d:$PWD $exe && echo "service: started (lock file .run/service.lock)"
}

case "$what" in
  deps) start_deps ;;
  web) start_deps && bash scripts/site.sh start && echo "web site: http://127.0.0.1:8080/Lanmetec/login.aspx" ;;
  service) start_deps && start_service ;;
  *) echo "usage: start.sh deps|web|service"; exit 2 ;;
esac
