#!/bin/bash
# Stops what start.sh started.
cd "$(dirname "$0")/run" 2>/dev/null || exit 0
for p in nginx fcgi fido2 keycloak paymentgateways mimecast cspcatalogue iptocountry registrar remoteagent licenseserver sqlserver; do
  if [ -f $p.pid ]; then
    kill "$(cat $p.pid)" 2>/dev/null || true
    rm -f $p.pid
  fi
done
echo "TalriRel stopped"
