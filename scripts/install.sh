#!/bin/bash
# Installs what BRINOVAN needs to run on Debian 12 (idempotent, non-interactive):
#   mono-complete          Mono runtime and framework assemblies (runs the program)
#   mono-fastcgi-server4   ASP.NET FastCGI server (fastcgi-mono-server4)
#   nginx-light            web front end on 127.0.0.1:8080
#   postgresql             PostgreSQL 15 (database kokuho)
#   unixodbc, odbc-postgresql   ODBC driver manager and the "PostgreSQL Unicode" driver
#   fonts-ipafont-gothic   Japanese TrueType font for the PDFs
#   poppler-utils          pdftotext/pdfinfo, to check PDFs in tests
#   jlha-utils, lhasa      LHA (.lzh) archivers for the data exchange files
# The .NET SDK (dotnet, used by the build and by stubs/vbnc) is expected to be on the machine.
set -euo pipefail
SUDO=""
[ "$(id -u)" = 0 ] || SUDO="sudo"
export DEBIAN_FRONTEND=noninteractive
PKGS="mono-complete mono-fastcgi-server4 nginx-light postgresql unixodbc odbc-postgresql fonts-ipafont-gothic poppler-utils jlha-utils lhasa"
missing=""
for p in $PKGS; do
    dpkg-query -W -f='${Status}' "$p" 2>/dev/null | grep -q "install ok installed" || missing="$missing $p"
done
if [ -n "$missing" ]; then
    $SUDO apt-get update
    $SUDO ${SUDO:+-E} apt-get install -y -o Dpkg::Options::=--force-confdef -o Dpkg::Options::=--force-confold $missing
fi
# the program runs its own PostgreSQL cluster on 127.0.0.1:5432 (scripts/db.sh): a system cluster
# that the package started would hold the port
if command -v pg_lsclusters >/dev/null; then
    pg_lsclusters -h | while read -r ver name port status rest; do
        [ "$status" = online ] && $SUDO pg_ctlcluster "$ver" "$name" stop || true
    done
fi
command -v dotnet >/dev/null || echo "install.sh: note: dotnet (.NET SDK) not found on PATH; the build and stubs/vbnc need it" >&2
echo "install.sh: all packages present"
