#!/bin/bash
# Stand-in for the Active Directory domain controllers / global catalogs: one slapd per organisation on loopback (LDAP 389 and GC 3268).
# Usage: directory.sh start|stop|reset   (reset = stop, wipe data, start with the seed entries)
# Admin binds (same password): the entry CN=Administrator,CN=Users,<domain DN>, and the suite's form
# CN=administrator@<dns domain>,CN=Users,<domain DN> (slapd takes only DNs; the code passes a user name on unchanged when it holds "@").
# Env: ELLERIX_DIRECTORY_DATA (data folder, default ${XDG_RUNTIME_DIR:-/tmp}/ellerix-directory),
#      ELLERIX_DIRECTORY_PASSWORD (Administrator password, default P@ssw0rd),
#      ELLERIX_SOURCE_IP / ELLERIX_TARGET_IP / ELLERIX_TENANT_IP (default 127.0.0.2 / .3 / .4),
#      ELLERIX_LDAP_PORT / ELLERIX_GC_PORT (default 389 / 3268).
set -e
HERE=$(cd "$(dirname "$0")" && pwd)
DATA=${ELLERIX_DIRECTORY_DATA:-${XDG_RUNTIME_DIR:-/tmp}/ellerix-directory}
PASSWORD=${ELLERIX_DIRECTORY_PASSWORD:-P@ssw0rd}
LDAP_PORT=${ELLERIX_LDAP_PORT:-389}
GC_PORT=${ELLERIX_GC_PORT:-3268}
SLAPD=$(command -v slapd || echo /usr/sbin/slapd)
ORGS="source:${ELLERIX_SOURCE_IP:-127.0.0.2}:DC=source,DC=local
target:${ELLERIX_TARGET_IP:-127.0.0.3}:DC=target,DC=local
tenant:${ELLERIX_TENANT_IP:-127.0.0.4}:DC=tenant,DC=local"

setup() { # name ip domainDN
  local d="$DATA/$1" admin="CN=Administrator,CN=Users,$3" conf="CN=Configuration,$3"
  local upn="CN=administrator@$(echo "$3" | sed 's/DC=//g; s/,/./g'),CN=Users,$3"
  mkdir -p "$d/config" "$d/domain"
  cat > "$d/rootdse.ldif" <<EOF
dn:
defaultNamingContext: $3
configurationNamingContext: $conf
schemaNamingContext: CN=Schema,$conf
rootDomainNamingContext: $3
dnsHostName: $2
serverName: CN=DC1,CN=Servers,CN=Default-First-Site-Name,CN=Sites,$conf
dsServiceName: CN=NTDS Settings,CN=DC1,CN=Servers,CN=Default-First-Site-Name,CN=Sites,$conf
EOF
  cat > "$d/slapd.conf" <<EOF
include /etc/ldap/schema/core.schema
include /etc/ldap/schema/cosine.schema
include /etc/ldap/schema/inetorgperson.schema
include $HERE/ad-exchange.schema
pidfile $d/slapd.pid
argsfile $d/slapd.args
modulepath /usr/lib/ldap
moduleload back_mdb
rootDSE $d/rootdse.ldif
sizelimit unlimited
access to attrs=userPassword by dn.exact="$admin" manage by self write by anonymous auth by * none
access to * by dn.exact="$admin" manage by * read
database mdb
suffix "$conf"
rootdn "$upn"
directory $d/config
index objectClass,objectCategory eq
database mdb
suffix "$3"
rootdn "$upn"
rootpw $PASSWORD
directory $d/domain
index objectClass,objectCategory,sAMAccountName,mailNickname,proxyAddresses,objectGUID eq
EOF
  if [ ! -f "$d/domain/data.mdb" ]; then
    sed -e "s/@IP@/$2/g" -e "s/@PASSWORD@/$PASSWORD/g" "$HERE/seed/$1.ldif" > "$d/seed.ldif"
    awk -v RS= -v ORS='\n\n' -v c="$conf" '{ dn = substr($0, 5, index($0, "\n") - 5); if (dn == c || substr(dn, length(dn) - length(c)) == "," c) print > "'"$d"'/seed-config.ldif"; else print > "'"$d"'/seed-domain.ldif" }' "$d/seed.ldif"
    "$SLAPD" -T add -f "$d/slapd.conf" -b "$conf" -l "$d/seed-config.ldif" -q
    "$SLAPD" -T add -f "$d/slapd.conf" -b "$3" -l "$d/seed-domain.ldif" -q
  fi
}

stop() {
  pkill -f "slapd -f $DATA/" 2>/dev/null || true
  for _ in $(seq 50); do pgrep -f "slapd -f $DATA/" >/dev/null || break; sleep 0.1; done
  rm -f "$DATA"/*/slapd.pid
}

start() {
  echo "$ORGS" | while IFS=: read -r name ip dn; do
    setup "$name" "$ip" "$dn"
    [ -f "$DATA/$name/slapd.pid" ] && kill -0 "$(cat "$DATA/$name/slapd.pid")" 2>/dev/null && continue
    "$SLAPD" -f "$DATA/$name/slapd.conf" -h "ldap://$ip:$LDAP_PORT/ ldap://$ip:$GC_PORT/"
    for _ in $(seq 50); do ldapsearch -x -H "ldap://$ip:$LDAP_PORT" -s base -b "" >/dev/null 2>&1 && break; sleep 0.1; done
    echo "$name: ldap://$ip:$LDAP_PORT gc://$ip:$GC_PORT $dn"
  done
}

case "$1" in
  start) start ;;
  stop) stop ;;
  reset) stop; rm -rf "$DATA"; start ;;
  *) echo "usage: $0 start|stop|reset" >&2; exit 2 ;;
esac
