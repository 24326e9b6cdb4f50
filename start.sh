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
REGISTRAR_PORT=${REGISTRAR_PORT:-14334}
IP2COUNTRY_PORT=${IP2COUNTRY_PORT:-14335}
CSP_PORT=${CSP_PORT:-14336}
PAYMENT_PORT=${PAYMENT_PORT:-14333}
KEYCLOAK_PORT=${KEYCLOAK_PORT:-14337}
FIDO2_PORT=${FIDO2_PORT:-14338}
MIMECAST_PORT=${MIMECAST_PORT:-14339}

# An incremental build: it compiles only what changed.
dotnet build TalriRel.sln -c Release -nologo -v q
mkdir -p "$RUN/nginx/logs" "$RUN/nginx/tmp" "$RUN/logs" "$RUN/mail"

# The site's settings point at this run's ports and folders.
sed -i -e "s|Server=127.0.0.1,[0-9]*;|Server=127.0.0.1,$SQL_PORT;|" \
       -e "s|pickupDirectoryLocation=\"[^\"]*\"|pickupDirectoryLocation=\"$RUN/mail\"|" \
       -e "s|http://127.0.0.1:[0-9]*/activate|http://127.0.0.1:$LICENSE_PORT/activate|" \
       -e "s|\"RemoteAgentURL\" value=\"[^\"]*\"|\"RemoteAgentURL\" value=\"http://127.0.0.1:$AGENT_PORT/\"|" \
       -e "s|\"DomainRegistrarURL\" value=\"[^\"]*\"|\"DomainRegistrarURL\" value=\"http://127.0.0.1:$REGISTRAR_PORT/\"|" \
       -e "s|\"IPToCountryURL\" value=\"[^\"]*\"|\"IPToCountryURL\" value=\"http://127.0.0.1:$IP2COUNTRY_PORT/\"|" \
       -e "s|\"CSPCatalogueURL\" value=\"[^\"]*\"|\"CSPCatalogueURL\" value=\"http://127.0.0.1:$CSP_PORT/\"|" \
       -e "s|\"MimeCastAPIURL\" value=\"[^\"]*\"|\"MimeCastAPIURL\" value=\"http://127.0.0.1:$MIMECAST_PORT/\"|" \
       -e "s#http://127.0.0.1:[0-9]*/sepa/#http://127.0.0.1:$PAYMENT_PORT/sepa/#" \
       -e "s|\"PasswordlessAuthAppUrl\" value=\"[^\"]*\"|\"PasswordlessAuthAppUrl\" value=\"http://127.0.0.1:$FIDO2_PORT\"|" \
       -e "s|\"BaseURL\" value=\"[^\"]*\"|\"BaseURL\" value=\"http://127.0.0.1:$HTTP_PORT/\"|" "$RUN/site/Web.config"

# SQL Server stand-in; the database is made from the schema and seed the first time.
SQL_DLL=stubs/SqlServer/bin/Release/net10.0/SqlServer.dll
if [ ! -f "$RUN/TalriRel.db" ]; then
  dotnet "$SQL_DLL" --load TalriRel/App_Data/TalriRel.sql --db "$RUN/TalriRel.db"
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

# The domain registrar's API (its registry is kept in run/registrar.json), the IP-to-country look-up and
# Microsoft's CSP offer catalogue.
[ -f "$RUN/registrar.json" ] || cp stubs/DomainRegistrar/registry.json "$RUN/registrar.json"
nohup dotnet stubs/DomainRegistrar/bin/Release/net10.0/DomainRegistrar.dll --port "$REGISTRAR_PORT" --data "$RUN/registrar.json" \
  > "$RUN/logs/registrar.log" 2>&1 &
echo $! > "$RUN/registrar.pid"
nohup dotnet stubs/IPToCountry/bin/Release/net10.0/IPToCountry.dll --port "$IP2COUNTRY_PORT" > "$RUN/logs/iptocountry.log" 2>&1 &
echo $! > "$RUN/iptocountry.pid"
nohup dotnet stubs/CSPCatalogue/bin/Release/net10.0/CSPCatalogue.dll --port "$CSP_PORT" > "$RUN/logs/cspcatalogue.log" 2>&1 &
echo $! > "$RUN/cspcatalogue.pid"
# The MimeCast (e-mail security) API: its accounts and keys are kept in run/mimecast.json.
[ -f "$RUN/mimecast.json" ] || cp stubs/MimeCast/mimecast.json "$RUN/mimecast.json"
nohup dotnet stubs/MimeCast/bin/Release/net10.0/MimeCast.dll --port "$MIMECAST_PORT" --data "$RUN/mimecast.json" > "$RUN/logs/mimecast.log" 2>&1 &
echo $! > "$RUN/mimecast.pid"
# The payment gateways' stand-in (SEPA, EPG): it declines every payment.
nohup dotnet stubs/PaymentGateways/bin/Release/net10.0/PaymentGateways.dll --port "$PAYMENT_PORT" --store "$RUN/payments.json" \
  > "$RUN/logs/paymentgateways.log" 2>&1 &
echo $! > "$RUN/paymentgateways.pid"
# The sign-in services' stand-ins: KeyCloak (realm "talrirel", client "talrirel") and the FIDO2 service.
nohup dotnet stubs/KeyCloak/bin/Release/net10.0/KeyCloak.dll --port "$KEYCLOAK_PORT" --client talrirel:talrirel-kc-secret \
  --user admin@talrirel.example:TalriRel-Admin1 > "$RUN/logs/keycloak.log" 2>&1 &
echo $! > "$RUN/keycloak.pid"
nohup dotnet stubs/Fido2/bin/Release/net10.0/Fido2.dll --port "$FIDO2_PORT" --data "$RUN/fido2.json" > "$RUN/logs/fido2.log" 2>&1 &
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
