#!/bin/bash
# Example: one transaction through the Webpay client library (webpay.client) against the
# gateway stand-in. Builds both if needed, starts the stand-in on 127.0.0.1, runs the example under
# mono (it prints the response fields), then stops the stand-in. Everything it writes goes into a
# temporary folder, removed at the end (including the Mono trust store the example adds the
# stand-in's CA to: XDG_CONFIG_HOME points there).
set -euo pipefail
cd "$(dirname "$0")"
PORT=${WEBPAY_PORT:-18443}
WORK=$(mktemp -d)
GATEWAY_PID=""
cleanup() {
  if [ -n "$GATEWAY_PID" ]; then kill "$GATEWAY_PID" 2>/dev/null || true; fi
  rm -rf "$WORK"
}
trap cleanup EXIT

for project in WebpayGateway.csproj example/WebpayExample.csproj; do
  dotnet build "$project" -nologo -v q > "$WORK/build.log" 2>&1 || { cat "$WORK/build.log"; exit 1; }
done

dotnet bin/Debug/net10.0/WebpayGateway.dll --port "$PORT" --ca "$WORK/ca.pem" > "$WORK/gateway.log" 2>&1 &
GATEWAY_PID=$!
for i in $(seq 1 100); do
  grep -q "listening" "$WORK/gateway.log" 2>/dev/null && break
  kill -0 "$GATEWAY_PID" 2>/dev/null || { cat "$WORK/gateway.log"; exit 1; }
  sleep 0.1
done

XDG_CONFIG_HOME="$WORK/config" mono example/bin/Debug/net48/WebpayExample.exe "$PORT" "$WORK/ca.pem"
echo "--- stand-in log"
cat "$WORK/gateway.log"
