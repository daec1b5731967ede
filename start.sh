#!/usr/bin/env bash
# Builds the web application and serves it at http://127.0.0.1:PORT/webform1.aspx (PORT is the
# first argument, 8080 by default): fastcgi-mono-server4 behind nginx, both on 127.0.0.1 only.
# Both stop when this script ends.
set -e
root=$(cd "$(dirname "$0")" && pwd)
port=${1:-8080}
app=$root/WebCalenderControl
dotnet build "$app/WebCalenderControl.vbproj" -nologo -v q
run=$(mktemp -d)
trap 'kill $(jobs -p) 2>/dev/null; wait; rm -rf "$run"' EXIT
trap 'exit 0' INT TERM
cat > "$run/nginx.conf" <<CONF
daemon off;
pid $run/nginx.pid;
error_log $run/error.log;
events {}
http {
    access_log off;
    client_body_temp_path $run/body;
    fastcgi_temp_path $run/fastcgi;
    server {
        listen 127.0.0.1:$port;
        root $app;
        location / {
            include /etc/nginx/fastcgi_params;
            fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
            fastcgi_pass 127.0.0.1:$((port + 1));
        }
    }
}
CONF
PATH=$root/stubs:$PATH fastcgi-mono-server4 --applications=/:"$app" --socket=tcp:127.0.0.1:$((port + 1)) &
nginx -p "$run" -c "$run/nginx.conf" &
echo "serving http://127.0.0.1:$port/webform1.aspx"
wait -n
