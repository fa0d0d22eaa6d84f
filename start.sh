#!/bin/bash
# Builds src/, starts MariaDB, the FastCGI server and nginx, and waits until pool.aspx answers.
set -e
cd "$(dirname "$0")"
dotnet build src
service mariadb start
mariadb < src/BBO.sql
ln -sf ../stubs/login.aspx src/login.aspx
while pkill -f 'fastcgi-mono-server4|nginx: master'; do sleep 1; done
PATH=$PWD/stubs:$PATH setsid fastcgi-mono-server4 /applications=/:$PWD/src /socket=tcp:127.0.0.1:9000 \
    > /var/log/fastcgi-mono.log 2>&1 < /dev/null &
nginx -c $PWD/nginx.conf > /var/log/nginx-bbo.log 2>&1 < /dev/null
for i in $(seq 120); do
    code=$(curl -s -o /dev/null -w '%{http_code}' http://127.0.0.1:8080/pool.aspx) || true
    if [ "$code" = 302 ]; then echo "Serving http://127.0.0.1:8080/pool.aspx"; exit 0; fi
    sleep 1
done
echo "pool.aspx did not answer; see /var/log/fastcgi-mono.log" >&2; exit 1
