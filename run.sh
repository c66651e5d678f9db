#!/bin/bash
# Starts or stops the site: PostgreSQL, fastcgi-mono-server4 (Mono's ASP.NET) on src/, and nginx before it.
#   ./run.sh start    build, start, print the URL (PORT, 8080 unless set; FASTCGI_PORT, 9000 unless set)
#   ./run.sh stop     stop what start started
#   ./run.sh test     build, start with the tests' data loaded, run the tests, stop
set -euo pipefail
cd "$(dirname "$0")"
ROOT=$PWD
STATE=$ROOT/.run
PORT=${PORT:-8080}
FASTCGI_PORT=${FASTCGI_PORT:-9000}
export MONO_IOMAP=all
SUDO=; [ "$(id -u)" = 0 ] || SUDO=sudo

as_postgres() { (cd / && $SUDO runuser -u postgres -- "$@"); }
sql() { PGPASSWORD=cas PGOPTIONS="-c client_min_messages=warning" psql -h 127.0.0.1 -U cas -d cas -q -v ON_ERROR_STOP=1 "$@"; }

start_db() {
    local version cluster port status
    read -r version cluster port status _ < <(pg_lsclusters -h | head -1)
    if [ "$status" != online ]; then
        $SUDO pg_ctlcluster "$version" "$cluster" start
        echo "$version $cluster" > "$STATE/postgres.started"
    fi
    as_postgres psql -tAc "SELECT 1 FROM pg_roles WHERE rolname = 'cas'" | grep -q 1 ||
        as_postgres psql -qc "CREATE ROLE cas LOGIN PASSWORD 'cas'"
    as_postgres psql -tAc "SELECT 1 FROM pg_database WHERE datname = 'cas'" | grep -q 1 ||
        as_postgres createdb -O cas cas
    sql -f src/Db/schema.sql
}

start_site() {
    mkdir -p "$STATE/tmp" && chmod 1777 "$STATE/tmp"
    nohup fastcgi-mono-server4 --applications=/:"$ROOT/src" --socket=tcp:127.0.0.1:"$FASTCGI_PORT" \
        > "$STATE/fastcgi.log" 2>&1 &
    echo $! > "$STATE/fastcgi.pid"
    sed -e "s|@STATE@|$STATE|g" -e "s|@PORT@|$PORT|g" -e "s|@FASTCGI_PORT@|$FASTCGI_PORT|g" nginx.conf > "$STATE/nginx.conf"
    nginx -c "$STATE/nginx.conf"
    for _ in $(seq 60); do
        case $(curl -s -o /dev/null -w '%{http_code}' "http://127.0.0.1:$PORT/") in 000|502) ;; *) break ;; esac
        sleep 1
    done
    echo "The site is at http://127.0.0.1:$PORT/Insurance/CashReceiptPrint.aspx"
}

stop() {
    [ -f "$STATE/nginx.pid" ] && nginx -c "$STATE/nginx.conf" -s stop 2>/dev/null || true
    [ -f "$STATE/fastcgi.pid" ] && kill "$(cat "$STATE/fastcgi.pid")" 2>/dev/null || true
    if [ -f "$STATE/postgres.started" ]; then
        $SUDO pg_ctlcluster $(cat "$STATE/postgres.started") stop
    fi
    rm -rf "$STATE"
}

mkdir -p "$STATE"
case "${1:-start}" in
    start) dotnet build src/App.vbproj -nologo -v q; start_db; start_site ;;
    test)
        dotnet build tests/App.Tests.vbproj -nologo -v q
        trap stop EXIT
        start_db
        sql -f tests/data.sql
        start_site
        packages=$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')
        mono "$packages/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe" tests/bin/App.Tests.dll ;;
    stop) stop ;;
    *) echo "usage: $0 [start|stop|test]" >&2; exit 2 ;;
esac
