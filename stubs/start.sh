#!/bin/bash
# Starts IvyConverter from the application folder with the stand-ins in place: the web stand-in on 127.0.0.1 as the
# program's HTTP proxy (its update, licence and video site servers), the encoding tools, and the desktop opener.
# Arguments go to IvyConverter (a URL: added to the running copy).
stubs="$(cd "$(dirname "$0")" && pwd)"
app="$stubs/../app"
bash "$stubs/install.sh" "$app"
port="${IVY_WEB_PORT:-8480}"
mono "$app/stubs/WebStandIn.exe" "$port" "$app/www" &
web=$!
trap 'kill $web 2>/dev/null' EXIT
export http_proxy="http://127.0.0.1:$port" MONO_IOMAP=all PATH="$stubs/bin:$PATH"
cd "$app" && mono IvyConverter.exe "$@"
