#!/usr/bin/env bash
# Starts the stand-in for the wellaTra web service and the apps service (WELLATRA.Stubs.WebServices)
# on port 80, after pointing the host names the code names at this machine: each is added to
# /etc/hosts as 127.0.0.1 when missing. Usage: start.sh [folder]  (needs root for /etc/hosts and port 80)
set -euo pipefail
here="$(cd "$(dirname "$0")" && pwd)"
folder="${1:-/tmp/wellatra-webservices}"
for host in web.example service.example apps.example apps2.example apps.service-host.example apps2.service-host.example; do
  grep -Eq "^[^#]*[[:space:]]$host([[:space:]]|$)" /etc/hosts || echo "127.0.0.1 $host" >> /etc/hosts
done
exe="$here/bin/Debug/net48/WELLATRA.Stubs.WebServices.exe"
[ -f "$exe" ] || dotnet build "$here/WebServices.vbproj" >/dev/null
export MONO_IOMAP=all
exec mono "$exe" "$folder"
