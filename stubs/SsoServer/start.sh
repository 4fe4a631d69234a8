#!/bin/bash
# Plain stand-in for the SSO sign-in server: starts it in the background under mono.
# Usage: stubs/SsoServer/start.sh <rundir> [port]   (pid in <rundir>/sso.pid, log in <rundir>/sso.log)
set -e
here="$(cd "$(dirname "$0")" && pwd)"
rundir="${1:?usage: start.sh <rundir> [port]}"; port="${2:-8081}"
mkdir -p "$rundir"
# stop a stand-in this script started earlier in the same rundir
if [ -f "$rundir/sso.pid" ] && kill -0 "$(cat "$rundir/sso.pid")" 2>/dev/null; then
  kill "$(cat "$rundir/sso.pid")"; while kill -0 "$(cat "$rundir/sso.pid")" 2>/dev/null; do sleep 0.1; done
fi
exe="$here/bin/Release/net48/SsoServer.exe"
[ -f "$exe" ] || dotnet build "$here/SsoServer.vbproj" -c Release -nologo -v q >"$rundir/sso-build.log" 2>&1
nohup mono "$exe" "$port" >>"$rundir/sso.log" 2>&1 &
echo $! >"$rundir/sso.pid"
for i in $(seq 1 60); do
  if curl -fsS -o /dev/null "http://127.0.0.1:$port/oups.aspx" 2>/dev/null; then echo "SSO stand-in on http://127.0.0.1:$port/"; exit 0; fi
  kill -0 "$(cat "$rundir/sso.pid")" 2>/dev/null || break
  sleep 0.5
done
echo "SSO stand-in did not start; see $rundir/sso.log" >&2; exit 1
