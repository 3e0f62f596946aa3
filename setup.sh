#!/usr/bin/env bash
# Installs the Debian packages MiteDex needs: Mono's FastCGI host and runtime, nginx,
# PostgreSQL (behind the SQL Server stand-in) and the SMTP server that receives the mail.
set -euo pipefail
pkgs="mono-devel mono-fastcgi-server4 nginx-light postgresql python3-aiosmtpd curl"
missing=$(dpkg-query -W -f='${Package} ${Status}\n' $pkgs 2>/dev/null | grep -c -v "install ok installed" || true)
if [ "$missing" != 0 ] || [ "$(dpkg-query -W $pkgs 2>/dev/null | wc -l)" -lt "$(echo $pkgs | wc -w)" ]; then
    apt-get update
    DEBIAN_FRONTEND=noninteractive apt-get install -y --no-install-recommends $pkgs
fi
