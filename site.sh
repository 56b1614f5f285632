#!/usr/bin/env bash
# Builds, lays out, starts and stops the System Settings site, and runs the tests.
#   bash site.sh build                      build App.dll and the stand-ins, and lay out site/ afresh
#   bash site.sh layout DIR                 lay out a fresh site (web content, bin/, database) in DIR
#   bash site.sh start [DIR] [PORT] [ACCOUNTS]
#                                           serve DIR (default site/, laid out when missing) at
#                                           http://127.0.0.1:PORT (default 9119), with the directory
#                                           stand-in on 127.0.0.1:389 and 636 holding ACCOUNTS
#   bash site.sh stop [DIR]                 stop what start started, by process id
#   bash site.sh test                       build, then run the tests
set -euo pipefail
here=$(cd "$(dirname "$0")" && pwd)
out="$here/build"

build() {
  (cd "$here" && npm ci --no-audit --no-fund --silent)
  dotnet build "$here/src/App.vbproj" -c Release -o "$out/bin" -nologo -v q
  dotnet build "$here/stubs/Directory/DirectoryStandIn.vbproj" -c Release -o "$out/directory" -nologo -v q
}

layout() {
  local dir=$1
  rm -rf "$dir" && mkdir -p "$dir/bin" "$dir/App_JScript"
  (cd "$here/src" && cp -r web.config selfdestruct App_Themes App_Data images "$dir/")
  cp "$out/bin/"*.dll "$dir/bin/"
  cp "$here/node_modules/jquery/dist/jquery.min.js" "$dir/App_JScript/jquery-1.12.4.min.js"
  sqlite3 "$dir/App_Data/Setup.db" < "$here/src/App_Data/Schema.sql"
}

start() {
  local dir=$(realpath -m "${1:-$here/site}") port=${2:-9119} accounts=${3:-}
  [ -d "$dir" ] || layout "$dir"
  local run="$dir/.run"
  mkdir -p "$run/tmp"
  local fcgi=$(python3 -c 'import socket; s=socket.socket(); s.bind(("127.0.0.1", 0)); print(s.getsockname()[1])')
  cat > "$run/nginx.conf" <<CONF
user root;
worker_processes 1;
pid $run/nginx.pid;
error_log $run/nginx-error.log;
events { worker_connections 64; }
http {
  access_log off;
  client_body_temp_path $run/tmp/body;
  fastcgi_temp_path $run/tmp/fastcgi;
  proxy_temp_path $run/tmp/proxy;
  uwsgi_temp_path $run/tmp/uwsgi;
  scgi_temp_path $run/tmp/scgi;
  client_body_buffer_size 1m;
  server {
    listen 127.0.0.1:$port;
    root $dir;
    location / {
      fastcgi_pass 127.0.0.1:$fcgi;
      include /etc/nginx/fastcgi_params;
      fastcgi_param PATH_INFO "";
      fastcgi_param HTTP_HOST \$host:\$server_port;
      fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
    }
  }
}
CONF
  # When the account check disconnects, Mono's LDAP client closes its socket while its own reader
  # thread may still read from it; that thread's ObjectDisposedException would end the whole host
  # (seen in 5 of 300 checks here). Under the legacy policy the host outlives such a thread.
  sed 's|</configuration>|<legacyUnhandledExceptionPolicy enabled="1"/></configuration>|' /etc/mono/config > "$run/mono.config"
  (cd "$run" && MONO_OPTIONS="--config $run/mono.config" MONO_MANAGED_WATCHER=disabled MONO_IOMAP=all exec nohup fastcgi-mono-server4 /applications=/:"$dir" /socket=tcp:127.0.0.1:$fcgi > fastcgi.log 2>&1) &
  echo $! > "$run/pids"
  nohup nginx -p "$run" -c "$run/nginx.conf" -g 'daemon off;' > "$run/nginx.log" 2>&1 &
  echo $! >> "$run/pids"
  nohup mono "$out/directory/DirectoryStandIn.exe" ${accounts:+"$(realpath "$accounts")"} > "$run/directory.log" 2>&1 &
  echo $! >> "$run/pids"
  for _ in $(seq 100); do
    curl -sf -o /dev/null "http://127.0.0.1:$port/App_Themes/styling.css" && (: < /dev/tcp/127.0.0.1/389) 2>/dev/null && { echo "serving http://127.0.0.1:$port/setup/systemsettings.aspx"; return 0; }
    sleep 0.2
  done
  echo "the site did not start; see $run" >&2
  return 1
}

stop() {
  local dir=$(realpath -m "${1:-$here/site}")
  [ -f "$dir/.run/pids" ] || return 0
  kill $(cat "$dir/.run/pids") 2>/dev/null || true
  for pid in $(cat "$dir/.run/pids"); do while kill -0 "$pid" 2>/dev/null; do sleep 0.1; done; done
  rm -f "$dir/.run/pids"
}

run_tests() {
  build
  dotnet build "$here/tests/Tests.vbproj" -c Release -o "$out/tests" -nologo -v q
  local status=0
  mono "${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe" "$out/tests/Tests.dll" -parallel none -xml "$out/results.xml" || status=$?
  sed -n 's/.*<assembly [^>]* passed="\([0-9]*\)" failed="\([0-9]*\)".*/\1 passed, \2 failed/p' "$out/results.xml"
  return $status
}

case "${1:-}" in
  build) build; stop "$here/site"; layout "$here/site" ;;
  layout) layout "$(realpath -m "$2")" ;;
  start) shift; start "$@" ;;
  stop) shift; stop "$@" ;;
  test) run_tests ;;
  *) sed -n '2,10p' "$0"; exit 2 ;;
esac
