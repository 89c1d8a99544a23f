#!/usr/bin/env bash
# Builds AdminTool, the stand-ins and the tests, starts the stand-in domain, and runs the tests
# under Mono and Xvfb. Installs what it needs (Debian packages; NuGet restore) on a fresh machine.
set -euo pipefail
cd "$(dirname "$0")/.."
need=""
for p in mono-complete xvfb xauth samba ldap-utils libmono-ldap4.0-cil; do
  dpkg -s "$p" >/dev/null 2>&1 || need="$need $p"
done
if [ -n "$need" ]; then
  apt-get update -qq
  DEBIAN_FRONTEND=noninteractive apt-get install -y -qq $need >/dev/null
fi
bash stubs/domain/start.sh
dotnet build tests/AdminTool.Tests.vbproj -nologo -v q
out=tests/bin/Debug/net48
runner=$(ls -d "${NUGET_PACKAGES:-$HOME/.nuget/packages}"/xunit.runner.console/2.9.3/tools/net472)
rm -f tests/results.xml
set +e
(cd "$out" && MONO_IOMAP=all timeout 1800 xvfb-run -a -s '-screen 0 1280x1024x24' \
  mono "$runner/xunit.console.exe" AdminTool.Tests.dll -noshadow -parallel none -xml ../../../results.xml "$@")
code=$?
set -e
python3 - <<'PY'
import xml.etree.ElementTree as ET
a = ET.parse('tests/results.xml').getroot().find('assembly')
total, failed, skipped = (int(a.get(k)) for k in ('total', 'failed', 'skipped'))
print(f"{total - failed - skipped} passed, {failed} failed, {skipped} skipped")
PY
exit $code
