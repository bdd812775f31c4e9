#!/usr/bin/env bash
# Starts the directory stand-in (Debian's slapd on 127.0.0.1) unless it is already answering.
# Settings: DIRECTORY_PORT (default 3890, as ADSystemInfo's default DC name localhost:3890) and
# DIRECTORY_DATA (the data folder, default /tmp/adutil-directory; seeded when new).
set -e
here="$(cd "$(dirname "$0")" && pwd)"
port="${DIRECTORY_PORT:-3890}"
data="${DIRECTORY_DATA:-/tmp/adutil-directory}"
answering() { ldapsearch -x -H "ldap://127.0.0.1:$port/" -b "" -s base > /dev/null 2>&1; }
answering && exit 0
mkdir -p "$data"
sed "s|@HERE@|$here|; s|@DATA@|$data|" "$here/slapd.conf" > "$data/slapd.conf"
[ -f "$data/data.mdb" ] || slapadd -q -f "$data/slapd.conf" -l "$here/seed.ldif"
/usr/sbin/slapd -f "$data/slapd.conf" -h "ldap://127.0.0.1:$port/"
for i in $(seq 50); do answering && exit 0; sleep 0.1; done
echo "directory stand-in did not start on port $port" >&2
exit 1
