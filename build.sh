#!/usr/bin/env bash
# Construit les deux parties, les stand-ins de stubs/ et le projet de tests.
set -euo pipefail
cd "$(dirname "$0")"
for p in stubs/SqlServer/SqlServer.vbproj stubs/SsoServer/SsoServer.vbproj \
         001_webAppStyle/src/webAppStyle.vbproj 002_SES/src/SES.vbproj tests/SES.Tests/SES.Tests.vbproj; do
    dotnet build "$p" -c Release -nologo -v q
done
