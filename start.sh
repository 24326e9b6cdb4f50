#!/bin/bash
# Starts TalriRel on 127.0.0.1: builds if needed, creates the database from the schema and seed if
# there is none, starts the SQL Server stand-in, fastcgi-mono-server4 and nginx, and prints the URL.
# ./stop.sh stops it. Everything it writes goes under run/.
set -euo pipefail
cd "$(dirname "$0")"
ROOT=$(pwd)
RUN=$ROOT/run
HTTP_PORT=${HTTP_PORT:-8080}
FCGI_PORT=${FCGI_PORT:-9000}
SQL_PORT=${SQL_PORT:-14330}
LICENSE_PORT=${LICENSE_PORT:-14331}
AGENT_PORT=${AGENT_PORT:-14332}
KEYCLOAK_PORT=${KEYCLOAK_PORT:-14334}
FIDO2_PORT=${FIDO2_PORT:-14335}

# An incremental build: it compiles only what changed.
dotnet build TalriRel.sln -c Release -nologo -v q
mkdir -p "$RUN/nginx/logs" "$RUN/nginx/tmp" "$RUN/logs" "$RUN/mail"

# The site's settings point at this run's ports and folders.
sed -i -e "s|Server=127.0.0.1,[0-9]*;|Server=127.0.0.1,$SQL_PORT;|" \
       -e "s|pickupDirectoryLocation=\"[^\"]*\"|pickupDirectoryLocation=\"$RUN/mail\"|" \
       -e "s|http://127.0.0.1:[0-9]*/activate|http://127.0.0.1:$LICENSE_PORT/activate|" \
       -e "s|\"RemoteAgentURL\" value=\"[^\"]*\"|\"RemoteAgentURL\" value=\"http://127.0.0.1:$AGENT_PORT/\"|" \
       -e "s|\"PasswordlessAuthAppUrl\" value=\"[^\"]*\"|\"PasswordlessAuthAppUrl\" value=\"http://127.0.0.1:$FIDO2_PORT\"|" \
       -e "s|\"BaseURL\" value=\"[^\"]*\"|\"BaseURL\" value=\"http://127.0.0.1:$HTTP_PORT/\"|" "$RUN/site/Web.config"

# SQL Server stand-in; the database is made from the schema and seed the first time.
SQL_DLL=stubs/SqlServer/bin/Release/net10.0/SqlServer.dll
if [ ! -f "$RUN/TalriRel.db" ]; then
  dotnet "$SQL_DLL" --load 001_RendaVik/src/App_Data/TalriRel.sql --db "$RUN/TalriRel.db"
fi
nohup dotnet "$SQL_DLL" --port "$SQL_PORT" --db "$RUN/TalriRel.db" > "$RUN/logs/sqlserver.log" 2>&1 &
echo $! > "$RUN/sqlserver.pid"

# The licence-activation server's stand-in: it refuses every activation.
nohup dotnet stubs/LicenseServer/bin/Release/net10.0/LicenseServer.dll "$LICENSE_PORT" > "$RUN/logs/licenseserver.log" 2>&1 &
echo $! > "$RUN/licenseserver.pid"

# The one stand-in agent for the remote servers the panel commands (Hyper-V, directory, mail...).
nohup dotnet stubs/RemoteAgent/bin/Release/net10.0/RemoteAgent.dll --port "$AGENT_PORT" --store "$RUN/remoteagent.json" \
  --files "$RUN/remoteagent-files" > "$RUN/logs/remoteagent.log" 2>&1 &
echo $! > "$RUN/remoteagent.pid"

# The sign-in services' stand-ins: KeyCloak (realm "talrirel", client "talrirel") and the FIDO2 service.
nohup dotnet stubs/KeyCloak/bin/Release/net10.0/KeyCloak.dll --port "$KEYCLOAK_PORT" --client talrirel:talrirel-kc-secret \
  --user admin@talrirel.example:TalriRel-Admin1 > "$RUN/logs/keycloak.log" 2>&1 &
echo $! > "$RUN/keycloak.pid"
nohup dotnet stubs/Fido2/bin/Release/net10.0/Fido2.dll --port "$FIDO2_PORT" --store "$RUN/fido2.json" > "$RUN/logs/fido2.log" 2>&1 &
echo $! > "$RUN/fido2.pid"

MONO_IOMAP=all nohup fastcgi-mono-server4 --applications=/:"$RUN/site" \
  --socket=tcp:127.0.0.1:$FCGI_PORT --printlog --loglevels=Standard > "$RUN/logs/fcgi.log" 2>&1 &
echo $! > "$RUN/fcgi.pid"

sed -e "s|SITE_ROOT|$RUN/site|g; s|RUN_DIR|$RUN|g; s|HTTP_PORT|$HTTP_PORT|g; s|FCGI_PORT|$FCGI_PORT|g" nginx.conf > "$RUN/nginx/nginx.conf"
nohup nginx -c "$RUN/nginx/nginx.conf" > "$RUN/logs/nginx.out" 2>&1 &
echo $! > "$RUN/nginx.pid"

for i in $(seq 1 50); do
  (exec 3<>/dev/tcp/127.0.0.1/$HTTP_PORT) 2>/dev/null && break
  sleep 0.2
done
echo "TalriRel: http://127.0.0.1:$HTTP_PORT/"
