#!/bin/bash
# ./run.sh serves the page; ./run.sh test also runs the tests, then stops what it started.
set -e
cd "$(dirname "$0")"
packages="curl mono-complete mono-fastcgi-server4 nginx postgresql"
dpkg -s $packages >/dev/null 2>&1 || { apt-get update; DEBIAN_FRONTEND=noninteractive apt-get install -y $packages; }
dotnet build -v q src/App.vbproj
mkdir -p .run
[ "$1" = test ] && trap 'nginx -p "$PWD/.run" -c nginx.conf -s stop; kill $smtp $fastcgi; service postgresql stop' EXIT
service postgresql start
su postgres -c "psql -lqt" | grep -q "^ polst " || su postgres -c "psql -qc \"CREATE ROLE polst LOGIN PASSWORD 'polst'\"; createdb -O polst polst"
export PGPASSWORD=polst PGHOST=localhost PGUSER=polst
psql -qf src/App_Data/schema.sql
echo "INSERT INTO users (user_name) VALUES (:'name') ON CONFLICT DO NOTHING" | psql -q -v name="$(whoami)"
export SMTP_LOG=$PWD/.run/smtp.log
python3 -u -m smtpd -n -c DebuggingServer localhost:2525 >"$SMTP_LOG" 2>&1 &
smtp=$!
fastcgi-mono-server4 /applications=/:"$PWD/src" /socket=tcp:127.0.0.1:9000 >.run/fastcgi.log 2>&1 &
fastcgi=$!
cat >.run/nginx.conf <<CONF
pid nginx.pid;
events {}
http {
  server {
    listen 8080;
    root $PWD/src;
    location / {
      include /etc/nginx/fastcgi_params;
      fastcgi_param PATH_INFO "";
      fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
      fastcgi_pass 127.0.0.1:9000;
    }
  }
}
CONF
nginx -p "$PWD/.run" -c nginx.conf >.run/nginx.log 2>&1
until curl -sfo /dev/null http://localhost:8080/AutoArchive.aspx; do sleep 1; done
echo "Serving http://localhost:8080/AutoArchive.aspx"
[ "$1" = test ] || exit 0
dotnet test tests
