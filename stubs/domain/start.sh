#!/bin/bash
# Stands in for the Active Directory domain controller (with Exchange 2003's directory side):
# a Samba AD DC for EJEMPLO.TEST on localhost, provisioned once into stubs/domain/run/.
# Run as root, from any folder. Again while running: nothing; provisioned but stopped: starts it.
set -e
HERE="$(cd "$(dirname "${BASH_SOURCE[0]}")" && pwd)"
RUN="$HERE/run"
CONF="$RUN/etc/smb.conf"
PIDF="$RUN/samba.pid"
BIND=(-x -H ldap://localhost -D Administrator@ejemplo.test -w Admin.Pass1)
export PATH="$PATH:/usr/sbin:/sbin"

if [ -f "$PIDF" ] && kill -0 "$(cat "$PIDF")" 2>/dev/null; then
  echo "dominio ya en marcha (pid $(cat "$PIDF"))"; exit 0
fi

if ! command -v samba >/dev/null || ! command -v samba-tool >/dev/null || ! command -v ldapsearch >/dev/null; then
  apt-get update
  DEBIAN_FRONTEND=noninteractive apt-get install -y samba ldap-utils
fi
# The distribution's own Samba services (started by the install) must not hold the ports.
for s in samba-ad-dc smbd nmbd winbind; do
  if command -v systemctl >/dev/null && systemctl is-active --quiet "$s" 2>/dev/null; then
    systemctl stop "$s"; systemctl disable "$s" 2>/dev/null || true
  elif [ -x "/etc/init.d/$s" ] && service "$s" status >/dev/null 2>&1; then
    service "$s" stop || true
  fi
done

if [ ! -f "$CONF" ]; then
  mkdir -p "$RUN"; rm -rf "$RUN/etc" "$RUN/private" "$RUN/state" "$RUN/cache" "$RUN/bind-dns" "$RUN/seeded"
  samba-tool domain provision --realm=EJEMPLO.TEST --domain=EJEMPLO --server-role=dc \
    --dns-backend=NONE --adminpass=Admin.Pass1 --targetdir="$RUN" \
    --option="interfaces=lo" --option="bind interfaces only=yes" --configfile=/dev/null >"$RUN/provision.log" 2>&1 \
    || { cat "$RUN/provision.log"; rm -f "$RUN/etc/smb.conf"; exit 1; }
  sed -i '/^\s*server services\s*=/d; s/^\[global\]$/[global]\n\tldap server require strong auth = no\n\tdsdb:schema update allowed = true\n\tserver services = ldap, rpc, kdc, cldap/' "$CONF"
fi

nohup samba -i -M single -s "$CONF" >>"$RUN/samba.log" 2>&1 </dev/null &
echo $! >"$PIDF"
for i in $(seq 1 120); do
  ldapsearch "${BIND[@]}" -b "" -s base namingContexts >/dev/null 2>&1 && break
  kill -0 "$(cat "$PIDF")" 2>/dev/null || { tail -20 "$RUN/samba.log"; echo "samba no arranca"; exit 1; }
  sleep 0.5
done
ldapsearch "${BIND[@]}" -b "" -s base namingContexts >/dev/null

# ldapmodify that tolerates entries/values already there (so a half-done load can be run again)
load() {
  local out; out="$(ldapmodify -c "${BIND[@]}" "$@" 2>&1)" || true
  if echo "$out" | grep -E '^ldap_|error' | grep -vqE 'Already exists|Type or value exists|\(68\)|\(20\)'; then
    echo "$out" | grep -B2 -A3 -E '^ldap_|error' >&2; echo "fallo cargando $*" >&2; return 1
  fi
}
if [ ! -f "$RUN/seeded" ]; then
  SCHEMA="CN=Schema,CN=Configuration,DC=ejemplo,DC=test"
  [ -f "$HERE/exchange-schema.ldif" ] && {
    load -f "$HERE/exchange-schema.ldif"
    printf 'dn:\nchangetype: modify\nadd: schemaUpdateNow\nschemaUpdateNow: 1\n-\n' | load
    [ -f "$HERE/exchange-classes.ldif" ] && load -f "$HERE/exchange-classes.ldif"
    printf 'dn:\nchangetype: modify\nadd: schemaUpdateNow\nschemaUpdateNow: 1\n-\n' | load
  }
  load -f "$HERE/seed.ldif"
  touch "$RUN/seeded"
fi
echo "dominio EJEMPLO.TEST en marcha en localhost:389 (pid $(cat "$PIDF"))"
