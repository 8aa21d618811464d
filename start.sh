#!/bin/bash
# Builds the site (src/) and serves it on 127.0.0.1:$PORT: nginx in front of fastcgi-mono-server4 on $PORT+1.
set -e
cd "$(dirname "$0")"
PORT=${PORT:-8080}
dotnet build src/App.vbproj -nologo -v:q -nodeReuse:false
run=$(mktemp -d)
cat > "$run/nginx.conf" <<CONF
daemon off;
pid $run/nginx.pid;
error_log $run/error.log;
events {}
http {
  client_body_temp_path $run; proxy_temp_path $run; fastcgi_temp_path $run; uwsgi_temp_path $run; scgi_temp_path $run;
  access_log off;
  server {
    listen 127.0.0.1:$PORT;
    root $PWD/src;
    location = /WebComponent/Blazor/Resources.Gizmox.WebGUI.Forms.Skins.CommonSkin.Interfaces.js.wgx {
      alias $PWD/stubs/Gizmox.WebGUI.Forms/Interfaces.js;
    }
    location / {
      fastcgi_pass 127.0.0.1:$((PORT + 1));
      include /etc/nginx/fastcgi_params;
      fastcgi_param PATH_INFO "";
      fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
    }
  }
}
CONF
fastcgi-mono-server4 /applications=/:$PWD/src/ /socket=tcp:127.0.0.1:$((PORT + 1)) &
trap "kill $! 2>/dev/null" EXIT
nginx -c "$run/nginx.conf"
