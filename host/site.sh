#!/bin/bash
# Installs, builds, serves and tests the site. The host: Mono's System.Web under Debian's
# fastcgi-mono-server4, behind nginx, which ends TLS with a self-signed certificate made at start
# and serves the static files. Everything runs on loopback; what it makes at run time is in .run/.
#   site.sh install | start | stop | test
set -e
cd "$(dirname "$0")/.."
root=$PWD
run=$root/.run
https_port=8443
http_port=8080
fastcgi_port=9000
export MONO_IOMAP=all

stop() {
    [ -f "$run/nginx.pid" ] && nginx -p "$run" -c "$run/nginx.conf" -s stop 2>/dev/null || true
    [ -f "$run/mono.pid" ] && kill "$(cat "$run/mono.pid")" 2>/dev/null || true
    rm -f "$run/mono.pid"
}

start() {
    stop
    dotnet build src/App.vbproj
    mkdir -p "$run"
    [ -f src/App_Data/Passwords.db ] || cat src/App_Data/schema.sql host/example.sql | sqlite3 src/App_Data/Passwords.db
    [ -f "$run/cert.pem" ] || openssl req -x509 -newkey rsa:2048 -nodes -days 365 -subj /CN=127.0.0.1 \
        -keyout "$run/key.pem" -out "$run/cert.pem" 2>/dev/null
    cat > "$run/nginx.conf" <<EOF
pid $run/nginx.pid;
error_log $run/nginx-error.log;
events {}
http {
    include /etc/nginx/mime.types;
    access_log off;
    server {
        listen 127.0.0.1:$https_port ssl;
        listen 127.0.0.1:$http_port;
        ssl_certificate $run/cert.pem;
        ssl_certificate_key $run/key.pem;
        root $root/src;
        location ~ ^/(bin|obj|App_Data)/ { return 404; }
        location ~* ^/(App_Themes|App_JScript|images|example)/.*\.(css|js|png|gif|html)$ { }
        location / {
            include /etc/nginx/fastcgi.conf;
            fastcgi_param PATH_INFO "";
            fastcgi_pass 127.0.0.1:$fastcgi_port;
        }
    }
}
EOF
    fastcgi-mono-server4 --applications=/:"$root/src" --socket=tcp:127.0.0.1:$fastcgi_port \
        --logfile="$run/mono.log" > "$run/mono.out" 2>&1 &
    echo $! > "$run/mono.pid"
    nginx -p "$run" -c "$run/nginx.conf"
    for _ in $(seq 60); do
        curl -fks -o /dev/null "https://127.0.0.1:$https_port/hosts/hostrecordsexist.aspx" && break
        sleep 1
    done
    echo "The pop-up:       https://127.0.0.1:$https_port/hosts/hostrecordsexist.aspx?HostID=1"
    echo "The example page: https://127.0.0.1:$https_port/example/hosts.html"
}

case "$1" in
install)
    apt-get update
    DEBIAN_FRONTEND=noninteractive apt-get install -y mono-complete mono-fastcgi-server4 nginx-light \
        openssl sqlite3 curl cpp binutils-mingw-w64-x86-64
    npm install --prefix "$run/npm" --no-save --no-package-lock jquery@1.12.4
    cp "$run/npm/node_modules/jquery/dist/jquery.min.js" src/App_JScript/jquery-1.12.4.min.js
    ;;
start) start ;;
stop) stop ;;
test)
    # The tests change the example data, so they run on a fresh copy of it.
    rm -f src/App_Data/Passwords.db
    start
    status=0
    dotnet test tests/Tests.vbproj || status=$?
    stop
    rm -f src/App_Data/Passwords.db
    exit $status
    ;;
*) echo "usage: $0 install|start|stop|test" >&2; exit 2 ;;
esac
