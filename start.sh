#!/usr/bin/env bash
# Serves the calculator at http://127.0.0.1:8080/DraleDor.aspx until Ctrl-C:
# Mono's FastCGI server runs the pages in src/, nginx passes HTTP requests to it.
set -e
here=$(cd "$(dirname "$0")" && pwd)
mkdir -p "$here/tmp"
fastcgi-mono-server4 /applications=/:"$here/src" /socket=tcp:127.0.0.1:9000 &
trap "kill $!" EXIT
nginx -p "$here/" -c nginx.conf -e stderr
