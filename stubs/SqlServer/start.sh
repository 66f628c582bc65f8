#!/bin/bash
# Starts the SQL Server stand-in: PostgreSQL (if it is not running), then SqlServer.exe in the
# background on 127.0.0.1:1433 (if nothing answers there yet). Stops nothing.
# Usage: stubs/SqlServer/start.sh [CATALOG script.sql...]   (scripts are T-SQL, run into CATALOG)
set -e
cd "$(dirname "$0")/../.."
exe=stubs/SqlServer/bin/Debug/SqlServer.exe
[ -f "$exe" ] || { echo "build first: dotnet build stubs/SqlServer/SqlServer.csproj" >&2; exit 1; }

up() { (exec 3<>"/dev/tcp/127.0.0.1/$1") 2>/dev/null; }

pgport=${PGPORT:-5432}
if ! up $pgport; then
  cluster=$(pg_lsclusters -h | awk -v p=$pgport '$3 == p {print $1 " " $2; exit}')
  if [ -z "$cluster" ]; then cluster="$(ls /usr/lib/postgresql | sort -n | tail -1) main"; pg_createcluster -p $pgport $cluster; fi
  pg_ctlcluster $cluster start
  for i in $(seq 30); do up $pgport && break; sleep 1; done
fi
# The stand-in logs in as postgres over 127.0.0.1 with this password.
runuser -u postgres -- psql -p $pgport -qc "ALTER USER postgres PASSWORD '${PGPASSWORD:-postgres}'" >/dev/null

if ! up "${TDS_PORT:-1433}"; then
  nohup mono "$exe" > stubs/SqlServer/bin/SqlServer.log 2>&1 &
  for i in $(seq 60); do up "${TDS_PORT:-1433}" && break; sleep 0.5; done
  up "${TDS_PORT:-1433}" || { cat stubs/SqlServer/bin/SqlServer.log >&2; exit 1; }
fi
echo "SQL Server stand-in on 127.0.0.1:${TDS_PORT:-1433} (log: stubs/SqlServer/bin/SqlServer.log)"

if [ $# -ge 2 ]; then mono "$exe" --load "$@"; fi
