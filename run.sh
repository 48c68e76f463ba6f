#!/bin/bash
# ./run.sh start: installs what the page needs, builds it and serves it on http://127.0.0.1:8080/
# ./run.sh test: the same, then runs the tests and stops what it started
set -e
cd "$(dirname "$0")"
apt-get update -q
DEBIAN_FRONTEND=noninteractive apt-get install -y -q mariadb-server mono-fastcgi-server4 nginx-light
dotnet build src/App.vbproj
pids=()
[ "$1" = test ] && trap 'kill "${pids[@]}"' EXIT
mkdir -p /run/mysqld && chown mysql: /run/mysqld
mariadbd --user=mysql & pids+=($!)
until mariadb -e '' 2>/dev/null; do sleep 1; done
mariadb -e "CREATE DATABASE IF NOT EXISTS backoffice; CREATE USER IF NOT EXISTS backoffice@'%' IDENTIFIED BY 'backoffice'; GRANT ALL ON backoffice.* TO backoffice@'%'"
mariadb backoffice < src/schema.sql
PATH=$PWD/stubs:$PATH fastcgi-mono-server4 /applications=/:$PWD/src/ /socket=tcp:127.0.0.1:9000 & pids+=($!)
nginx -p "$PWD" -c nginx.conf & pids+=($!)
for i in {1..60}; do curl -sf -o /dev/null http://127.0.0.1:8080/MemberSetFrontFeature.aspx && break; sleep 1; done
if [ "$1" = test ]; then
    dotnet test tests
else
    echo "Open http://127.0.0.1:8080/MemberSetFrontFeature.aspx"
fi
