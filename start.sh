#!/bin/sh
# Builds the dietary print preview and serves it at http://127.0.0.1:PORT/Dietary/DTPrintPreview.aspx until stopped
# (Ctrl+C): mono-fastcgi-server4 (ASP.NET 4 on Mono) behind nginx, both on 127.0.0.1 only.
# Usage: ./start.sh [PORT]    PORT defaults to $PORT, else 8080. WEB_ROOT (default src) is the folder served: the
# build goes to its bin/, and its database App_Data/hospital.db is created from App_Data/schema.sql when missing.
set -e
cd "$(dirname "$0")"
port=${1:-${PORT:-8080}}
root=$(cd "${WEB_ROOT:-src}" && pwd)

dotnet build src/App.vbproj -nologo -v q -o "$root/bin"
dotnet build stubs/SignInStub.vbproj -nologo -v q -o "$root/bin"

jquery="$root/jqueryui/js/jquery-1.9.0.js"
if [ ! -f "$jquery" ]; then
  mkdir -p "$(dirname "$jquery")"
  pack=$(mktemp -d)
  (cd "$pack" && npm pack jquery@1.9.1 --silent >/dev/null && tar xzf jquery-1.9.1.tgz package/jquery.js)
  cp "$pack/package/jquery.js" "$jquery"
  rm -rf "$pack"
fi

[ -f "$root/App_Data/hospital.db" ] || sqlite3 "$root/App_Data/hospital.db" < "$root/App_Data/schema.sql"

run=$(mktemp -d)
trap 'kill $fcgi 2>/dev/null; rm -rf "$run"' EXIT
trap 'exit 0' INT TERM
export MONO_IOMAP=all
fastcgi-mono-server4 /applications=/:"$root" /socket=unix:"$run/fcgi.sock" >"$run/fcgi.log" 2>&1 &
fcgi=$!
[ "$(id -u)" = 0 ] && user="user root;"
cat > "$run/nginx.conf" <<CONF
${user:-}
worker_processes 1;
pid $run/nginx.pid;
error_log stderr;
events { worker_connections 64; }
http {
    access_log off;
    client_body_temp_path $run/body;
    fastcgi_temp_path $run/fastcgi;
    server {
        listen 127.0.0.1:$port;
        root $root;
        location / {
            include /etc/nginx/fastcgi_params;
            fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
            fastcgi_param PATH_INFO "";
            fastcgi_pass unix:$run/fcgi.sock;
        }
    }
}
CONF
echo "Serving http://127.0.0.1:$port/Dietary/DTPrintPreview.aspx (sign in: /Login.aspx?UserName=NAME&ReturnUrl=URL)"
nginx -p "$run" -c "$run/nginx.conf" -g 'daemon off;'
