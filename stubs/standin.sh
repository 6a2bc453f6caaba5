#!/usr/bin/env bash
# SQL Server stand-in: starts or stops PostgreSQL and the TDS stand-in in front of it.
#   stubs/standin.sh start DIR   makes DIR a PostgreSQL data folder where it is none, creates the program's
#                                login and databases and loads src/Veritabani.sql, then serves on the
#                                settings' port
#   stubs/standin.sh stop DIR
# PostgreSQL runs as the postgres user, on 127.0.0.1 at PGPORT (54330 unless set).
set -euo pipefail
here=$(cd "$(dirname "$0")" && pwd)
dir=$(mkdir -p "$2" && cd "$2" && pwd)
pgport=${PGPORT:-54330}
setting() { sed -n "s|.*<setting name=\"$1\".*<value>\(.*\)</value>.*|\1|p" "$here/../src/App.config"; }
port=$(setting SUNUCU | cut -d, -f2)
login=$(setting GIRIS) password=$(setting SIFRE) database=$(setting DATABASENAME | tr A-Z a-z)
as_postgres() { runuser -u postgres -- "$@"; }
bin=$(ls -d /usr/lib/postgresql/*/bin | tail -n 1)

if [ "$1" = stop ]; then
  [ -f "$dir/standin.pid" ] && kill "$(cat "$dir/standin.pid")" 2>/dev/null || true
  rm -f "$dir/standin.pid"
  as_postgres "$bin/pg_ctl" -D "$dir/data" -m fast stop >/dev/null 2>&1 || true
  exit 0
fi

dotnet build "$here/SqlServerStandIn.vbproj" -v q -nologo >/dev/null
standin="dotnet $here/bin/Debug/net10.0/SqlServerStandIn.dll"
chown postgres "$dir"
d=$dir
while [ "$d" != / ]; do d=$(dirname "$d"); as_postgres test -x "$d" || chmod o+x "$d"; done
fresh=
if [ ! -f "$dir/data/PG_VERSION" ]; then
  as_postgres "$bin/initdb" -D "$dir/data" -U postgres -E UTF8 --locale=C.UTF-8 --auth-local=trust --auth-host=scram-sha-256 >/dev/null
  fresh=1
fi
as_postgres "$bin/pg_ctl" -D "$dir/data" -l "$dir/postgresql.log" -w \
  -o "-c listen_addresses=127.0.0.1 -p $pgport -k $dir/data" start >/dev/null
if [ -n "$fresh" ]; then
  sql() { as_postgres "$bin/psql" -h "$dir/data" -p "$pgport" -U postgres -v ON_ERROR_STOP=1 -q -d "$1" -c "$2"; }
  sql postgres "create role \"$login\" login superuser password '$password'"
  for db in master "$database"; do
    sql postgres "create database \"$db\" owner \"$login\""
    sql "$db" "create schema dbo authorization \"$login\""
  done
  $standin load "$pgport" "$database" "$login" "$password" "$here/../src/Veritabani.sql"
fi
nohup $standin serve "$port" "$pgport" >"$dir/standin.log" 2>&1 &
echo $! >"$dir/standin.pid"
for _ in $(seq 50); do (exec 3<>"/dev/tcp/127.0.0.1/$port") 2>/dev/null && exit 0; sleep 0.2; done
echo "the stand-in did not start: $dir/standin.log" >&2
exit 1
