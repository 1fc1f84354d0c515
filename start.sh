#!/bin/bash
# Builds the site and serves it on http://127.0.0.1:PORT/ (default 8080) with nginx and
# fastcgi-mono-server4 until Ctrl-C.
set -e
root=$(cd "$(dirname "$0")" && pwd)
port=${1:-8080}
dotnet build "$root/src" -v q -nologo
dotnet build "$root/stubs" -v q -nologo
[ -f "$root/src/App_Data/forum.db" ] || sqlite3 "$root/src/App_Data/forum.db" < "$root/src/App_Data/schema.sql"
run=$(mktemp -d)
cat > "$run/nginx.conf" <<CONF
daemon off;
user $(id -un);
pid $run/nginx.pid;
error_log $run/error.log;
events {}
http {
  access_log off;
  client_body_temp_path $run;
  fastcgi_temp_path $run;
  server {
    listen 127.0.0.1:$port;
    root $root/src;
    # ASP.NET keeps these folders from the web; Mono's server here does not.
    location ~ ^/(App_Data|bin)/ { return 403; }
    location / {
      include /etc/nginx/fastcgi_params;
      fastcgi_param PATH_INFO "";
      fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
      fastcgi_pass unix:$run/fastcgi.sock;
    }
  }
}
CONF
PATH="$root/stubs:$PATH" fastcgi-mono-server4 /applications=/:"$root/src" /socket=unix /filename="$run/fastcgi.sock" &
nginx -c "$run/nginx.conf" -e "$run/error.log" &
trap 'kill $(jobs -p) 2>/dev/null; wait; rm -rf "$run"' EXIT
trap 'exit 0' INT TERM
echo "Serving http://127.0.0.1:$port/Success.aspx and http://127.0.0.1:$port/Thumbnail.aspx"
wait
