#!/bin/bash
# Starts the CRM tickets screen on http://127.0.0.1:8080/ (run as root; a second run finds all in place):
# Debian's packages, PostgreSQL with db/schema.sql and db/sample.sql, the build, fastcgi-mono-server4 behind nginx.
set -e
cd "$(dirname "$0")"
root=$(pwd)

missing=""
command -v mono >/dev/null || missing="$missing mono-runtime"
command -v fastcgi-mono-server4 >/dev/null || missing="$missing mono-fastcgi-server4"
[ -e /usr/lib/mono/4.5/System.Web.Extensions.dll ] || missing="$missing libmono-system-web-extensions4.0-cil"
command -v nginx >/dev/null || missing="$missing nginx-light"
command -v pg_ctlcluster >/dev/null || missing="$missing postgresql"
if [ -n "$missing" ]; then
    apt-get update -q
    DEBIAN_FRONTEND=noninteractive apt-get install -y -q $missing
fi

# The database: role and database crm, then the schema and the sample data afresh.
# A lock file left by a server that no longer runs (gone, or a zombie with no command line) would stop the start.
lock=/var/run/postgresql/.s.PGSQL.5432.lock
[ -e $lock ] && ! grep -qs postgres "/proc/$(head -1 $lock)/cmdline" && rm -f $lock
service postgresql start
until su postgres -c "psql -qc 'SELECT 1'" >/dev/null 2>&1; do sleep 1; done
su postgres -c "psql -tAc \"SELECT 1 FROM pg_roles WHERE rolname = 'crm'\"" | grep -q 1 ||
    su postgres -c "psql -qc \"CREATE ROLE crm LOGIN PASSWORD 'crm'\""
su postgres -c "psql -tAc \"SELECT 1 FROM pg_database WHERE datname = 'crm'\"" | grep -q 1 ||
    su postgres -c "createdb -O crm crm"
PGPASSWORD=crm psql -q -h 127.0.0.1 -U crm -d crm -v ON_ERROR_STOP=1 -f db/schema.sql -f db/sample.sql

dotnet build src/App.vbproj -nologo -v q

# fastcgi-mono-server4 compiles the .aspx and .master files with the vbnc bridge of src/stubs.
if ! pgrep -f "fastcgi-mono-server4.*:$root/src" >/dev/null; then
    pkill -f fastcgi-mono-server4 && sleep 2 || true
    PATH="$root/src/stubs:$PATH" nohup fastcgi-mono-server4 /applications=/:"$root/src" /socket=tcp:127.0.0.1:9000 \
        >/tmp/crm-fastcgi.log 2>&1 &
fi
cat > /etc/nginx/conf.d/crm.conf <<CONF
server {
    listen 127.0.0.1:8080;
    root $root/src;
    location / {
        include /etc/nginx/fastcgi_params;
        fastcgi_param PATH_INFO "";
        fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
        fastcgi_pass 127.0.0.1:9000;
    }
}
CONF
if pgrep -x nginx >/dev/null; then nginx -s reload; else nginx; fi

for i in $(seq 120); do
    curl -sf -o /dev/null http://127.0.0.1:8080/stubs/SignIn.aspx && break
    sleep 2
done
echo "Sign in at http://127.0.0.1:8080/stubs/SignIn.aspx"
