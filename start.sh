#!/usr/bin/env bash
# Starts the site: PostgreSQL with the schema and sample data, the build, fastcgi-mono-server4 behind nginx, all on 127.0.0.1.
# Ends first what an earlier run of it started, by the ids it kept in .run/.
set -e
cd "$(dirname "$0")"
run=$PWD/.run
pg=/usr/lib/postgresql/15/bin
mkdir -p $run/tmp
[ -f $run/pgdata ] && runuser -u postgres -- $pg/pg_ctl -D "$(cat $run/pgdata)" stop && rm -rf "$(dirname "$(cat $run/pgdata)")" || true
kill $(cat $run/*.pid 2>/dev/null) 2>/dev/null && sleep 2 || true
# A fresh cluster in /tmp, where the postgres user can reach it wherever the checkout lies.
data=$(mktemp -d /tmp/rhtype-pg.XXXXXX)
echo $data/db > $run/pgdata
chown postgres $data
runuser -u postgres -- $pg/initdb -D $data/db -A trust -U postgres > /dev/null
runuser -u postgres -- $pg/pg_ctl -D $data/db -o "-p 5439 -k $data -c listen_addresses=127.0.0.1" -l $data/pg.log -w start
psql -q -h 127.0.0.1 -p 5439 -U postgres -f db/schema.sql -f db/data.sql
npm install --no-audit --no-fund
dotnet build src/App.vbproj
dotnet build stubs/Stubs.vbproj
fastcgi-mono-server4 /applications=/:$PWD/ /socket=tcp:127.0.0.1:9000 > $run/fastcgi.log 2>&1 &
echo $! > $run/fastcgi.pid
nginx -c $PWD/nginx.conf -p $run/ -e $run/nginx.log &
echo $! > $run/nginx.pid
for i in $(seq 60); do curl -sf -o /dev/null http://127.0.0.1:8080/stubs/Login.aspx && break; sleep 1; done
echo "Site: http://127.0.0.1:8080/src/ResultTypeRH.aspx"
