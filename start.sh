#!/usr/bin/env bash
# Builds MiteDex and starts it on this machine: PostgreSQL, the SQL Server stand-in, the SMTP
# server, Mono's FastCGI host and nginx on 127.0.0.1:8080. Stops them all when it ends.
set -euo pipefail
ROOT=$(cd "$(dirname "$0")" && pwd)
VAR="$ROOT/var"
PGPORT=54329
export MONO_IOMAP=all
mkdir -p "$VAR"/{phonebook,lists,spool,queue,log}

dotnet build "$ROOT/src/MiteDex.vbproj" -nologo -v q
dotnet build "$ROOT/stubs/SqlServer/SqlServer.vbproj" -nologo -v q

pids=()
stop() {
    trap - EXIT INT TERM
    kill "${pids[@]}" 2>/dev/null || true
    runuser -u postgres -- /usr/lib/postgresql/15/bin/pg_ctl -D "$PGDATA" -m fast stop >/dev/null 2>&1 || true
    wait 2>/dev/null || true
}
trap stop EXIT INT TERM

# PostgreSQL refuses to run as root: its files belong to the postgres user.
PGDATA="$VAR/pgdata"
runuser -u postgres -- test -x "$VAR" || PGDATA="/tmp/mitedex-pgdata"
if [ ! -s "$PGDATA/PG_VERSION" ]; then
    mkdir -p "$PGDATA" && chown postgres "$PGDATA"
    runuser -u postgres -- /usr/lib/postgresql/15/bin/initdb -D "$PGDATA" -U postgres --auth=trust >/dev/null
fi
runuser -u postgres -- /usr/lib/postgresql/15/bin/pg_ctl -D "$PGDATA" -w -l "$PGDATA/log" \
    -o "-p $PGPORT -k $PGDATA -c listen_addresses=127.0.0.1" start >/dev/null
psql="psql -h 127.0.0.1 -p $PGPORT -U postgres -q -v ON_ERROR_STOP=1"
if [ -z "$($psql -tAc "select 1 from pg_database where datname='mitedex'")" ]; then
    $psql -c "create database mitedex"
    for f in schema procs data; do $psql -d mitedex -f "$ROOT/db/$f.sql"; done
fi

dotnet "$ROOT/stubs/SqlServer/bin/SqlServer.dll" 14330 "Host=127.0.0.1;Port=$PGPORT;Username=postgres;Database=mitedex" \
    >"$VAR/log/sqlserver.log" 2>&1 &
pids+=($!)
# The password mail has a line longer than SMTP's 1000: the server takes longer lines.
/usr/bin/python3 -c 'import sys, aiosmtpd.smtp as s; s.SMTP.line_length_limit = 1 << 16; from aiosmtpd.main import main; main(sys.argv[1:])' \
    -n -l 127.0.0.1:25 -c aiosmtpd.handlers.Mailbox "$VAR/mail" >"$VAR/log/smtp.log" 2>&1 &
pids+=($!)
(cd "$ROOT/src" && exec fastcgi-mono-server4 /applications=/:. /socket=tcp:127.0.0.1:9000 \
    >"$VAR/log/mono.log" 2>&1) &
pids+=($!)
cat >"$VAR/nginx.conf" <<CONF
daemon off;
pid $VAR/nginx.pid;
error_log $VAR/log/nginx.log;
events {}
http {
    access_log off;
    client_body_temp_path $VAR/nginx;
    client_max_body_size 20m;
    server {
        listen 127.0.0.1:8080;
        root $ROOT/src;
        location = / { return 302 /Default.aspx; }
        location / {
            include /etc/nginx/fastcgi_params;
            fastcgi_param PATH_INFO "";
            fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
            fastcgi_pass 127.0.0.1:9000;
        }
    }
}
CONF
mkdir -p "$VAR/nginx"
nginx -c "$VAR/nginx.conf" -p "$VAR" &
pids+=($!)

for i in $(seq 1 120); do
    curl -s -o /dev/null "http://127.0.0.1:8080/Default.aspx" && break
    sleep 1
done
echo "MiteDex is running at http://127.0.0.1:8080/Default.aspx (Ctrl-C stops it)"
wait -n "${pids[@]}"
