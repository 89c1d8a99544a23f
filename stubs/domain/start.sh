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

if [ -f "$PIDF" ] && [ "$(cat "/proc/$(cat "$PIDF")/comm" 2>/dev/null)" = samba ]; then
  echo "dominio ya en marcha (pid $(cat "$PIDF"))"; exit 0
fi

if ! command -v samba >/dev/null || ! command -v samba-tool >/dev/null || ! command -v ldapsearch >/dev/null; then
  apt-get update
  DEBIAN_FRONTEND=noninteractive apt-get install -y samba ldap-utils
fi
# The distribution's own Samba services (started by the install) must not hold the ports.
for s in samba-ad-dc smbd nmbd winbind; do
  if command -v systemctl >/dev/null && systemctl is-active --quiet "$s" 2>/dev/null; then
    systemctl stop "$s" || true; systemctl disable "$s" 2>/dev/null || true
  elif [ -x "/etc/init.d/$s" ] && service "$s" status >/dev/null 2>&1; then
    service "$s" stop || true
  fi
done

if [ ! -f "$CONF" ]; then
  mkdir -p "$RUN"; rm -rf "$RUN/etc" "$RUN/private" "$RUN/state" "$RUN/cache" "$RUN/bind-dns" "$RUN/seeded"
  samba-tool domain provision --realm=EJEMPLO.TEST --domain=EJEMPLO --server-role=dc \
    --dns-backend=NONE --adminpass=Admin.Pass1 --targetdir="$RUN" --host-name=dc1 --option="netbios name=DC1" \
    --option="interfaces=lo" --option="bind interfaces only=yes" --configfile=/dev/null >"$RUN/provision.log" 2>&1 \
    || { cat "$RUN/provision.log"; rm -f "$RUN/etc/smb.conf"; exit 1; }
  sed -i '/^\s*server services\s*=/d; s/^\[global\]$/[global]\n\tldap server require strong auth = no\n\tdsdb:schema update allowed = true\n\tserver services = ldap, rpc, kdc, cldap/' "$CONF"
fi

if ldapsearch "${BIND[@]}" -b "" -s base namingContexts >/dev/null 2>&1; then
  echo "el dominio ya responde en localhost:389 desde otra copia (no se arranca otro)"; exit 0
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
  load -f "$HERE/exchange-schema.ldif"   # attributes, schemaUpdateNow, classes, mayContain, schemaUpdateNow
  load -f "$HERE/seed.ldif"
  touch "$RUN/seeded"
fi

# The seeded file servers and PCs: one folder each (\\HOST\share is /HOST/share under MONO_IOMAP=all)
if [ ! -d "$RUN/hosts" ]; then
  mk() { local h="$1"; shift; for d in "$@"; do mkdir -p "$RUN/hosts/$h/$d"; done; }
  DS="C\$/Documents and Settings"
  mk FS01 Datos/Contabilidad Datos/Ventas/2008 Datos/Ventas/2009 Datos/Personal Publico/Plantillas Publico/Software "C\$/Windows"
  mk FS02 Proyectos/Madrid Proyectos/Barcelona Usuarios/jgarcia Usuarios/mlopez "C\$/Windows"
  mk PC01 "$DS/jgarcia/Escritorio" "$DS/jgarcia/Mis documentos" "$DS/mlopez/Escritorio" "$DS/mlopez/Mis documentos" \
    "$DS/Administrador/Escritorio" "$DS/All Users/Escritorio" "$DS/Default User/Escritorio" "C\$/Windows"
  mk PC02 "$DS/pmartin/Escritorio" "$DS/pmartin/Mis documentos" "$DS/All Users/Escritorio" "$DS/Default User/Escritorio" "C\$/Windows"
  echo "Carpeta publica del servidor FS01" >"$RUN/hosts/FS01/Publico/Leeme.txt"
  # Each host's registry (stubs/WbemScripting.vb: key, name, type, data): Windows keeps ProxyEnable in
  # every profile's Internet Settings; PC01's user has a proxy set.
  IS='HKEY_CURRENT_USER\SOFTWARE\Microsoft\Windows\CurrentVersion\Internet Settings'
  for h in FS01 FS02 PC02; do printf '%s\tProxyEnable\tREG_DWORD\t0\n' "$IS" >"$RUN/hosts/$h/Registro.txt"; done
  printf '%s\tProxyEnable\tREG_DWORD\t1\n%s\tProxyServer\tREG_SZ\tproxy.ejemplo.test:8080\n%s\tProxyOverride\tREG_SZ\t*.ejemplo.test;<local>\n' \
    "$IS" "$IS" "$IS" >"$RUN/hosts/PC01/Registro.txt"
fi
for h in "$RUN"/hosts/*/; do
  h="$(basename "$h")"
  if [ -L "/$h" ] || [ ! -e "/$h" ]; then ln -sfn "$RUN/hosts/$h" "/$h"; else echo "aviso: /$h existe y no es un enlace" >&2; fi
done

echo "dominio EJEMPLO.TEST en marcha en localhost:389 (pid $(cat "$PIDF"))"
