#!/usr/bin/env bash
# Installs the Debian packages MiteDex needs: Mono's FastCGI host and runtime, nginx,
# PostgreSQL (behind the SQL Server stand-in) and the SMTP server that receives the mail.
set -euo pipefail
pkgs="mono-devel mono-fastcgi-server4 nginx-light postgresql python3-aiosmtpd curl"
if ! dpkg -s $pkgs >/dev/null 2>&1; then
    apt-get update
    DEBIAN_FRONTEND=noninteractive apt-get install -y $pkgs
fi
