#!/bin/bash
# Builds the site, starts mono-fastcgi-server4 on src/ and nginx in front of it, and waits
# until http://127.0.0.1:8080/WebForm1.aspx answers (the first request compiles the page).
set -e
cd "$(dirname "$0")"
dotnet build src
fastcgi-mono-server4 /applications=/:"$PWD/src" /socket=tcp:127.0.0.1:9000 &>/tmp/blog-fastcgi.log &
nginx -p "$PWD" -c host/nginx.conf
curl -sf --retry 30 --retry-all-errors --retry-delay 2 -o /dev/null http://127.0.0.1:8080/WebForm1.aspx
