#!/usr/bin/env bash
# Starts the site on http://127.0.0.1:$PORT (default 8080): builds if needed, lays out the site's bin/,
# then runs the application builder service (tcp 127.0.0.1:8090), the GIS server stand-in (tcp 127.0.0.1:8095;
# its services on http://127.0.0.1:8096, catalogue GIS_SERVER_CATALOG, default stubs/GISServer/Catalog.xml)
# and fastcgi-mono-server4 behind nginx
# in the background. "./start.sh stop" stops them.
# Settings (environment): PORT, FCGI_PORT (default 9000), WINDOWS_USERS_FILE (sign-in users,
# default 003_ASP/src/App_Data/users.txt), METABASE_FOLDER (web server stand-in, default 003_ASP/src/App_Data),
# RUN_DIR (nginx config, logs and pid files, default .run).
set -euo pipefail
ROOT=$(cd "$(dirname "$0")" && pwd)
SITE=$ROOT/003_ASP/src
RUN=${RUN_DIR:-$ROOT/.run}
PORT=${PORT:-8080}
FCGI_PORT=${FCGI_PORT:-9000}

stop() {
  for name in nginx fastcgi service gisserver; do
    if [ -f "$RUN/$name.pid" ]; then
      pid=$(cat "$RUN/$name.pid")
      kill "$pid" 2>/dev/null || true
      while kill -0 "$pid" 2>/dev/null; do sleep 0.2; done
      rm -f "$RUN/$name.pid"
    fi
  done
}
if [ "${1:-}" = stop ]; then stop; exit 0; fi

# what the site runs with
missing=()
command -v nginx >/dev/null || missing+=(nginx-light)
command -v fastcgi-mono-server4 >/dev/null || missing+=(mono-fastcgi-server4)
command -v gcc >/dev/null || missing+=(gcc)
command -v mono >/dev/null || missing+=(mono-complete)
if [ ${#missing[@]} -gt 0 ]; then
  apt-get update -qq
  DEBIAN_FRONTEND=noninteractive apt-get install -y -qq "${missing[@]}" >/dev/null
fi

# build when the page assembly is missing or older than a source file
OUT=$SITE/bin/Debug/net48
SVC=$ROOT/005_ArcGIS/service/bin/Debug/net48
GIS=$ROOT/stubs/GISServer/bin/Debug/net48
if [ ! -f "$OUT/App.dll" ] || [ ! -f "$SVC/ApplicationBuilderService.exe" ] || [ ! -f "$GIS/GISServer.exe" ] || [ -n "$(find "$ROOT"/00* "$ROOT/stubs" \( -name obj -o -name bin \) -prune -o \
     -type f \( -name '*.cs' -o -name '*.vb' -o -name '*.resx' -o -name '*proj' -o -name '*.targets' -o -name '*.html' \) \
     -newer "$OUT/App.dll" -print -quit)" ]; then
  (cd "$ROOT" && dotnet build 003_ASP/src/App.vbproj && dotnet build 005_ArcGIS/service/ApplicationBuilderService.csproj && dotnet build stubs/GISServer/GISServer.csproj)
fi

# lay out: the site root is 003_ASP/src and its bin/ gets the assemblies; the sign-in stand-in
# (stubs/WindowsLogon) is built as a native library that App_Code.dll.config maps advapi32/kernel32 to
cp "$OUT"/*.dll "$ROOT/stubs/WindowsLogon/App_Code.dll.config" "$SITE/bin/"
NATIVE=$ROOT/stubs/WindowsLogon/bin
mkdir -p "$NATIVE" "$RUN/nginx"
if [ ! -f "$NATIVE/libwindowslogon.so" ] || [ "$ROOT/stubs/WindowsLogon/windowslogon.c" -nt "$NATIVE/libwindowslogon.so" ]; then
  gcc -shared -fPIC -o "$NATIVE/libwindowslogon.so" "$ROOT/stubs/WindowsLogon/windowslogon.c"
fi

stop
export MONO_IOMAP=all
export LD_LIBRARY_PATH=$NATIVE${LD_LIBRARY_PATH:+:$LD_LIBRARY_PATH}
export WINDOWS_USERS_FILE=${WINDOWS_USERS_FILE:-$SITE/App_Data/users.txt}
export METABASE_FOLDER=${METABASE_FOLDER:-$SITE/App_Data}

nohup mono "$SVC/ApplicationBuilderService.exe" >"$RUN/service.log" 2>&1 &
echo $! >"$RUN/service.pid"

GIS_SERVER_CATALOG=${GIS_SERVER_CATALOG:-$ROOT/stubs/GISServer/Catalog.xml} GIS_SERVER_RUN_DIR=$RUN nohup mono "$GIS/GISServer.exe" >"$RUN/gisserver.out" 2>&1 &
echo $! >"$RUN/gisserver.pid"

nohup fastcgi-mono-server4 /applications=/:"$SITE" /socket=tcp:127.0.0.1:"$FCGI_PORT" \
  >"$RUN/fastcgi.log" 2>&1 &
echo $! >"$RUN/fastcgi.pid"

# the workers run as the user who starts the site, so they reach the checkout wherever it lies
cat >"$RUN/nginx.conf" <<EOF
user $(id -un) $(id -gn);
worker_processes 1;
pid $RUN/nginx.pid;
error_log $RUN/nginx-error.log;
events { worker_connections 64; }
http {
  access_log $RUN/nginx-access.log;
  client_body_temp_path $RUN/nginx/body;
  fastcgi_temp_path $RUN/nginx/fastcgi;
  proxy_temp_path $RUN/nginx/proxy;
  scgi_temp_path $RUN/nginx/scgi;
  uwsgi_temp_path $RUN/nginx/uwsgi;
  server {
    listen 127.0.0.1:$PORT;
    root $SITE;
    location = / { rewrite ^ /Default.aspx last; }
    # Mono's ScriptManager writes ScriptReference paths with their "~/" unresolved
    rewrite ^.*/~/(.*)\$ /\$1 last;
    location ~ ^/(bin|obj|App_Data)/ { return 404; }
    location / {
      include /etc/nginx/fastcgi_params;
      fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
      fastcgi_param PATH_INFO "";
      fastcgi_pass 127.0.0.1:$FCGI_PORT;
    }
  }
}
EOF
nginx -c "$RUN/nginx.conf"

# wait for the first page (the first request compiles the theme and may take a while)
for _ in $(seq 1 120); do
  case $(curl -s -o /dev/null -w '%{http_code}' "http://127.0.0.1:$PORT/Login.aspx") in
    000|502) sleep 1 ;;
    *) break ;;
  esac
done
echo "Serving http://127.0.0.1:$PORT/ (logs in $RUN). Stop with: $0 stop"
