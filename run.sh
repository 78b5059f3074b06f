#!/usr/bin/env bash
# Builds and starts the site on this machine: the SQL Server stand-in (stubs/SqlServerStub) on a new
# database from DB.TrlBatchRpt.DAT/TrlBatchRpt.sql, mono-fastcgi-server4 and nginx, all on 127.0.0.1.
#   ./run.sh        serve until Ctrl-C
#   ./run.sh test   run the tests against it, then stop
set -e
cd "$(dirname "$0")"
root=$PWD run=$PWD/.run
mkdir -p "$run/tmp"
export HOME=$run TMPDIR=$run/tmp SITE_URL=http://127.0.0.1:8480/UI.TrlBatchRpt.Web/
dotnet build src -nologo -v q
dotnet build stubs/SqlServerStub -nologo -v q
cat > "$run/nginx.conf" <<CONF
pid nginx.pid;
error_log stderr;
events {}
http {
  access_log off;
  server {
    listen 127.0.0.1:8480;
    root $root/src;
    location / {
      fastcgi_pass 127.0.0.1:9480;
      include /etc/nginx/fastcgi_params;
      fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
    }
  }
}
CONF
trap 'kill $(jobs -p) 2>/dev/null' EXIT
mono stubs/SqlServerStub/bin/Debug/net48/SqlServerStub.exe 14330 "$run/TrlBatchRpt.db" DB.TrlBatchRpt.DAT/TrlBatchRpt.sql &
fastcgi-mono-server4 --applications=/UI.TrlBatchRpt.Web:"$root/src" --socket=tcp:127.0.0.1:9480 > "$run/fastcgi.log" 2>&1 &
nginx -p "$run" -c "$run/nginx.conf" -g 'daemon off;' &
for i in $(seq 60); do curl -sf -o /dev/null "${SITE_URL}FrmTrlBatch02.aspx" && break; sleep 1; done
echo "Menu: ${SITE_URL}FrmPrintMenu.aspx?csmBatchNo=115-001&csmYear=115&csmNo=1"
if [ "$1" = test ]; then
  dotnet test tests/UITrlBatchRpt.Tests -nologo
else
  wait
fi
