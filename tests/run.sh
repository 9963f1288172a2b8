#!/usr/bin/env bash
# Installs what is missing, builds both programs and the tests, starts aiosmtpd on 127.0.0.1 and
# runs every test under Xvfb, with the settings kept in a new folder.
set -euo pipefail
cd "$(dirname "$0")/.."
sudo=""; [ "$(id -u)" = 0 ] || sudo=sudo
if ! dpkg -s mono-complete xvfb xauth python3-aiosmtpd >/dev/null 2>&1; then
  $sudo apt-get update
  $sudo env DEBIAN_FRONTEND=noninteractive apt-get install -y mono-complete xvfb xauth python3-aiosmtpd
fi
dotnet build tests/EZMailSend.Tests/EZMailSend.Tests.vbproj

work=$(mktemp -d)
export EZMS_MAILDIR=$work/mail
EZMS_SMTP_PORT=$(/usr/bin/python3 -c 'import socket; s = socket.socket(); s.bind(("127.0.0.1", 0)); print(s.getsockname()[1])')
export EZMS_SMTP_PORT
/usr/bin/python3 -m aiosmtpd -n -l "127.0.0.1:$EZMS_SMTP_PORT" -c aiosmtpd.handlers.Mailbox "$EZMS_MAILDIR" &
smtpd=$!
trap 'kill $smtpd' EXIT
for _ in $(seq 100); do (exec 3<>"/dev/tcp/127.0.0.1/$EZMS_SMTP_PORT") 2>/dev/null && break; sleep 0.1; done

packages=$(dotnet nuget locals global-packages -l | sed 's/^global-packages: *//')
HOME=$work xvfb-run -a mono "$packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe" tests/EZMailSend.Tests/bin/Debug/net48/EZMailSend.Tests.dll
