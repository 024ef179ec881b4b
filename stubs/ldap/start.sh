#!/usr/bin/env bash
# STAND-IN: not part of the product. Starts an OpenLDAP slapd that stands in for the Active Directory
# domain controller the program talks to (LDAPHOSTNAME option): suffix DC=local, users in
# CN=Users,DC=local (schema: ad-schema.ldif, data: seed.ldif), anonymous read allowed,
# simple bind with a user's DN and password.
# Needs Debian's slapd and ldap-utils installed (the caller installs them); run as root.
# Every run stops the slapd a previous run started (by its pid file), rebuilds config and data from
# scratch and starts again, then waits until it answers. `start.sh stop` only stops it.
# Settings (environment): LDAP_STUB_DIR (default /tmp/stub-ldap), LDAP_PORT (default 389).
# With the default port, LDAPHOSTNAME=localhost; with another port, LDAPHOSTNAME=localhost:PORT.
set -euo pipefail

HERE="$(cd "$(dirname "${BASH_SOURCE[0]}")" && pwd)"
DIR="${LDAP_STUB_DIR:-/tmp/stub-ldap}"
PORT="${LDAP_PORT:-389}"
SUFFIX="DC=local"
PIDFILE="$DIR/slapd.pid"

stop_ours() {
    [ -f "$PIDFILE" ] || return 0
    local pid
    pid="$(cat "$PIDFILE" 2>/dev/null || true)"
    if [ -n "$pid" ] && [ -d "/proc/$pid" ] && grep -q slapd "/proc/$pid/comm" 2>/dev/null; then
        kill "$pid" 2>/dev/null || true
        for _ in $(seq 1 50); do [ -d "/proc/$pid" ] || break; sleep 0.2; done
        [ -d "/proc/$pid" ] && kill -9 "$pid" 2>/dev/null || true
    fi
    rm -f "$PIDFILE"
}

for tool in slapd slapadd ldapsearch; do
    command -v "$tool" >/dev/null 2>&1 || [ -x "/usr/sbin/$tool" ] || {
        echo "start.sh: $tool not found: install Debian's slapd and ldap-utils first" >&2; exit 1; }
done
export PATH="$PATH:/usr/sbin"

stop_ours
if [ "${1:-}" = "stop" ]; then echo "stub LDAP stopped"; exit 0; fi

# Something else (for example Debian's own slapd service) on the port would answer instead of us.
if ldapsearch -x -LLL -o nettimeout=2 -H "ldap://127.0.0.1:$PORT/" -s base -b "" 1.1 >/dev/null 2>&1; then
    echo "start.sh: another LDAP server already listens on 127.0.0.1:$PORT (stop it, or set LDAP_PORT)" >&2
    exit 1
fi

rm -rf "$DIR"
mkdir -p "$DIR/slapd.d" "$DIR/data"

cat > "$DIR/config.ldif" <<EOF
dn: cn=config
objectClass: olcGlobal
cn: config
olcPidFile: $PIDFILE
olcArgsFile: $DIR/slapd.args
olcLogLevel: none

dn: cn=module{0},cn=config
objectClass: olcModuleList
cn: module{0}
olcModulePath: /usr/lib/ldap
olcModuleLoad: back_mdb

dn: cn=schema,cn=config
objectClass: olcSchemaConfig
cn: schema

include: file:///etc/ldap/schema/core.ldif
include: file:///etc/ldap/schema/cosine.ldif
include: file:///etc/ldap/schema/inetorgperson.ldif
include: file://$HERE/ad-schema.ldif

dn: olcDatabase={-1}frontend,cn=config
objectClass: olcDatabaseConfig
objectClass: olcFrontendConfig
olcDatabase: {-1}frontend
olcDefaultSearchBase: $SUFFIX
olcAccess: {0}to dn.base="" by * read
olcAccess: {1}to dn.base="cn=Subschema" by * read

dn: olcDatabase={0}config,cn=config
objectClass: olcDatabaseConfig
olcDatabase: {0}config
olcAccess: {0}to * by dn.exact=gidNumber=0+uidNumber=0,cn=peercred,cn=external,cn=auth manage by * none

dn: olcDatabase={1}mdb,cn=config
objectClass: olcDatabaseConfig
objectClass: olcMdbConfig
olcDatabase: {1}mdb
olcSuffix: $SUFFIX
olcDbDirectory: $DIR/data
olcDbMaxSize: 104857600
olcRootDN: CN=admin,$SUFFIX
olcDbIndex: objectClass eq
olcDbIndex: sAMAccountName eq
olcAccess: {0}to attrs=userPassword by self write by anonymous auth by * none
olcAccess: {1}to * by * read
EOF

slapadd -q -n 0 -F "$DIR/slapd.d" -l "$DIR/config.ldif"
slapadd -q -n 1 -F "$DIR/slapd.d" -l "$HERE/seed.ldif"

URLS="ldap://127.0.0.1:$PORT/"
if ip -6 addr show dev lo 2>/dev/null | grep -q '::1/128'; then URLS="$URLS ldap://[::1]:$PORT/"; fi
slapd -F "$DIR/slapd.d" -h "$URLS"

for _ in $(seq 1 100); do
    if ldapsearch -x -LLL -o nettimeout=2 -H "ldap://127.0.0.1:$PORT/" -b "$SUFFIX" -s base 1.1 >/dev/null 2>&1; then
        echo "stub LDAP up: ldap://127.0.0.1:$PORT/ suffix $SUFFIX (pid $(cat "$PIDFILE"))"
        exit 0
    fi
    sleep 0.2
done
echo "start.sh: slapd did not answer on port $PORT" >&2
exit 1
