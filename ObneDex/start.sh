#!/usr/bin/env bash
# Starts the ObneDex web application on http://127.0.0.1:$PORT/ (builds nothing: run ./build.sh first):
# the SQL Server stand-in, fastcgi-mono-server4 on the site root ObneDex/src, and nginx in front.
# Runs until stopped (Ctrl-C or a signal), then stops all three.
#   PORT      web port (8080)
#   SQL_PORT  the SQL Server stand-in's port (1433, the one DBScript/ObneDex.ini names)
#   DATA      the stand-in's database folder ($HOME/.local/share/ObneDex/sql)
set -euo pipefail
here=$(cd "$(dirname "$0")" && pwd)
site=$here/src
root=$(dirname "$here")
PORT=${PORT:-8080}
SQL_PORT=${SQL_PORT:-1433}
run=$(mktemp -d "${TMPDIR:-/tmp}/obnedex.XXXXXX")
# VB's SaveSetting keeps the last login name under $HOME/.mono; the site's paths are written with backslashes.
[ -w "${HOME:-/nonexistent}" ] || { export HOME=$run/home; mkdir -p "$HOME"; }
DATA=${DATA:-$HOME/.local/share/ObneDex/sql}
mkdir -p "$DATA"
export MONO_IOMAP=all

# nginx's workers run as the user who starts it (the setting is ignored when that is not root).
cat > "$run/nginx.conf" <<EOF
user $(id -un) $(id -gn);
worker_processes 1;
pid $run/nginx.pid;
error_log $run/nginx-error.log;
daemon off;
events { worker_connections 256; }
http {
  access_log $run/nginx-access.log;
  client_body_temp_path $run/body;
  fastcgi_temp_path $run/fastcgi;
  proxy_temp_path $run/proxy;
  uwsgi_temp_path $run/uwsgi;
  scgi_temp_path $run/scgi;
  client_max_body_size 20m;
  server {
    listen 127.0.0.1:$PORT;
    root $site;
    # The pages are UTF-8 (web.config's responseEncoding); Mono's host does not name the charset.
    charset utf-8;
    # Files/ holds uploads and working files that the pages read on the server; none is served, in any letter case.
    location ~* ^/(obj|bin|Files)/ { return 404; }
    location / {
      include /etc/nginx/fastcgi_params;
      fastcgi_param PATH_INFO "";
      fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
      fastcgi_pass unix:$run/fastcgi.socket;
    }
  }
}
EOF

pids=()
stop() { trap - EXIT INT TERM; kill "${pids[@]}" 2>/dev/null || true; wait 2>/dev/null || true; rm -rf "$run"; }
trap stop EXIT
trap 'exit 0' INT TERM

dotnet "$root/stubs/SqlServer/bin/Debug/net10.0/SqlServer.dll" --port "$SQL_PORT" --data "$DATA" > "$run/sqlserver.log" 2>&1 &
pids+=($!)
fastcgi-mono-server4 /applications=/:"$site" /socket=unix:"$run/fastcgi.socket" > "$run/fastcgi.log" 2>&1 &
pids+=($!)
nginx -p "$run" -c "$run/nginx.conf" -e "$run/nginx-error.log" &
pids+=($!)
echo "ObneDex: http://127.0.0.1:$PORT/FormLogin.aspx (logs in $run)"
wait -n "${pids[@]}" || true
echo "ObneDex: a server ended; its log:" >&2
tail -n 20 "$run"/*.log >&2
exit 1
