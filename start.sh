#!/usr/bin/env bash
# Builds the application and starts PostgreSQL (creating the database from src/App_Data/schema.sql
# when it does not exist yet), Mono's FastCGI server and nginx on 127.0.0.1, then prints the menu's URL.
set -e
cd "$(dirname "$0")"
ROOT=$(pwd)
PORT=${PORT:-8090}
FCGI_PORT=${FCGI_PORT:-9090}

dotnet build src -nologo -v q

service postgresql start
if [ -z "$(su postgres -c "psql -tAc \"SELECT 1 FROM pg_database WHERE datname = 'velbeza'\"")" ]; then
    su postgres -c "psql -qc \"CREATE ROLE velbeza LOGIN PASSWORD 'velbeza'\"; createdb -O velbeza velbeza"
    PGPASSWORD=velbeza psql -q -h 127.0.0.1 -U velbeza -d velbeza -v ON_ERROR_STOP=1 -f src/App_Data/schema.sql
fi

[ -f /tmp/velbeza-nginx.pid ] && kill "$(cat /tmp/velbeza-nginx.pid)" 2>/dev/null || true
pkill -f "fastcgi-mono-server4.*tcp:127.0.0.1:$FCGI_PORT" || true
sleep 1

MONO_IOMAP=all nohup fastcgi-mono-server4 /applications=/UI.VelbeZa.Web:"$ROOT"/src/ \
    /socket=tcp:127.0.0.1:$FCGI_PORT > /tmp/velbeza-fastcgi.log 2>&1 &

cat > /tmp/velbeza-nginx.conf <<CONF
pid /tmp/velbeza-nginx.pid;
error_log /tmp/velbeza-nginx.log;
events {}
http {
    access_log off;
    server {
        listen 127.0.0.1:$PORT;
        root $ROOT/src;
        location / {
            fastcgi_pass 127.0.0.1:$FCGI_PORT;
            include /etc/nginx/fastcgi_params;
            fastcgi_param PATH_INFO "";
            fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
        }
    }
}
CONF
nginx -c /tmp/velbeza-nginx.conf

URL="http://127.0.0.1:$PORT/UI.VelbeZa.Web/FrmPrintMenu.aspx"
for i in $(seq 60); do
    [ "$(curl -s -o /dev/null -w "%{http_code}" "$URL")" = 200 ] && break
    sleep 1
done
echo "Print menu: $URL?acmno=1&acmWordNum=A001&PageDataQty=20"
