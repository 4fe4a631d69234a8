#!/bin/bash
# Plain stand-in for the company's Active Directory: Debian's slapd on ldap://127.0.0.1:3890/,
# suffix dc=company,dc=example, anonymous read, one account per seeded employee with pwdLastSet
# set at start so the master page shows its three password-expiry cases:
#   jtremblay 44 days 12 h ago (1 day left), mgagnon 40 days (5), lroy 10 days (35).
# The times count from local midnight, so the days left do not depend on the hour of the day.
# Usage (as root): stubs/directory/start.sh <rundir> [port]   (config, data, pid and log in <rundir>)
set -e
here="$(cd "$(dirname "$0")" && pwd)"
rundir="$(mkdir -p "${1:?usage: start.sh <rundir> [port]}" && cd "$1" && pwd)"; port="${2:-3890}"
command -v slapd >/dev/null && command -v ldapsearch >/dev/null ||
  { apt-get update -qq && DEBIAN_FRONTEND=noninteractive apt-get install -y -qq slapd ldap-utils >/dev/null; }

# stop a directory this script started earlier in the same rundir, then start afresh
if [ -f "$rundir/slapd.pid" ] && kill -0 "$(cat "$rundir/slapd.pid")" 2>/dev/null; then
  kill "$(cat "$rundir/slapd.pid")"; for i in $(seq 1 50); do [ -f "$rundir/slapd.pid" ] || break; sleep 0.1; done
fi
rm -rf "$rundir/ldap-data"; mkdir -p "$rundir/ldap-data"
sed -e "s|@HERE@|$here|g" -e "s|@RUNDIR@|$rundir|g" "$here/slapd.conf" >"$rundir/slapd.conf"

midnight=$(date -d 'today 00:00' +%s)
filetime() { echo $(( ($1 + 11644473600) * 10000000 )); }
account() { # user, seconds before midnight
  printf 'dn: cn=%s,dc=company,dc=example\nobjectClass: user\ncn: %s\nsn: %s\nsAMAccountName: %s\npwdLastSet: %s\n\n' \
    "$1" "$1" "$1" "$1" "$(filetime $((midnight - $2)))"
}
{
  printf 'dn: dc=company,dc=example\nobjectClass: dcObject\nobjectClass: organization\ndc: company\no: company\n\n'
  account jtremblay $((44 * 86400 + 12 * 3600))
  account mgagnon $((40 * 86400))
  account lroy $((10 * 86400))
} >"$rundir/directory.ldif"
slapadd -q -f "$rundir/slapd.conf" -l "$rundir/directory.ldif" >"$rundir/slapd.log" 2>&1

slapd -f "$rundir/slapd.conf" -h "ldap://127.0.0.1:$port/" >>"$rundir/slapd.log" 2>&1
for i in $(seq 1 50); do
  if ldapsearch -x -H "ldap://127.0.0.1:$port/" -b dc=company,dc=example -s base dn >/dev/null 2>&1; then
    echo "directory on ldap://127.0.0.1:$port/"; exit 0
  fi
  sleep 0.2
done
echo "directory did not start; see $rundir/slapd.log" >&2; exit 1
