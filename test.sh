#!/bin/bash
# Builds the solution and runs the tests; the results go to TestResults/.
set -euo pipefail
cd "$(dirname "$0")"
dotnet build TalriRel.sln -nologo -v q
dotnet test tests/TalriRel.Tests.vbproj --no-build -nologo --logger "trx;LogFileName=tests.trx" --results-directory TestResults
