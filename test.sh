#!/bin/bash
# Builds the program, the library and their tests, sets up the stand-ins the tests use, runs both
# test suites under Mono (the program's under Xvfb) and prints "N passed, N failed".
set -u
cd "$(dirname "$0")"
root=$(pwd)
export MONO_IOMAP=all

for project in SOXBackup/SOXBackup.Tests/SOXBackup.Tests.vbproj LansaTraDBTestLib/LansaTraDBTestLib.Tests/LansaTraDBTestLib.Tests.csproj; do
  out=$(dotnet build -nologo -v q "$project" 2>&1) || { echo "$out"; exit 1; }
done
runner=$(ls ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe)

# SQL Server stand-in on 127.0.0.1 (stopped when the tests end) and the Sage 300 stand-in's sample
# site, whose organisations live there. The tests find the server through SOX_SQL_SERVER.
export SOX_SQL_SERVER="127.0.0.1,${SOX_SQL_PORT:-14330}" SOX_SQL_PASSWORD="Sox-Test-1"
rm -rf "$root/.tools/sql" "$root/.tools/site"
stubs/SqlServer/start.sh "$root/.tools/sql" "${SOX_SQL_PORT:-14330}" "$SOX_SQL_PASSWORD" || exit 1
trap 'kill $(cat "$root/.tools/sql/server.pid") $(jobs -p) 2>/dev/null' EXIT
stubs/Sage300/setup-site.sh "$root/.tools/site" "$SOX_SQL_SERVER" sa "$SOX_SQL_PASSWORD" >/dev/null || exit 1
# 7-Zip, net and the browser stand-ins; a real FTP server (Debian's pyftpdlib) on 127.0.0.1.
stubs/commands/setup.sh || exit 1
export PATH="$root/stubs/commands:$PATH" NET_USE_FILE="$root/.tools/net-use" XDG_OPEN_LOG="$root/.tools/xdg-open.log" TASK_SCHEDULER_FOLDER="$root/.tools/tasks"
export SOX_FTP_PORT=${SOX_FTP_PORT:-2121} SOX_FTP_ROOT="$root/.tools/ftp"
rm -rf "$SOX_FTP_ROOT" && mkdir -p "$SOX_FTP_ROOT"
/usr/bin/python3 -m pyftpdlib -i 127.0.0.1 -p "$SOX_FTP_PORT" -w -d "$SOX_FTP_ROOT" -u sox -P sox-ftp > "$root/.tools/ftp.log" 2>&1 &
# A real SMTP server (Debian's aiosmtpd) keeping what it receives in a mailbox, and OpenSSH's sshd
# for SFTP with a user of its own.
export SOX_SMTP_PORT=${SOX_SMTP_PORT:-2525} SOX_MAILBOX="$root/.tools/mail" SOX_SFTP_PORT=${SOX_SFTP_PORT:-2222}
/usr/bin/python3 -m aiosmtpd -n -l "127.0.0.1:$SOX_SMTP_PORT" -c aiosmtpd.handlers.Mailbox "$SOX_MAILBOX" > "$root/.tools/smtp.log" 2>&1 &
id soxsftp >/dev/null 2>&1 || useradd -m soxsftp
echo 'soxsftp:sox-sftp' | chpasswd
ssh-keygen -A >/dev/null && mkdir -p /run/sshd
/usr/sbin/sshd -D -p "$SOX_SFTP_PORT" -o ListenAddress=127.0.0.1 -o PasswordAuthentication=yes -o PidFile="$root/.tools/sshd.pid" > "$root/.tools/sshd.log" 2>&1 &
for port in "$SOX_FTP_PORT" "$SOX_SMTP_PORT" "$SOX_SFTP_PORT"; do
  for i in $(seq 1 50); do (exec 3<>"/dev/tcp/127.0.0.1/$port") 2>/dev/null && break; sleep 0.2; done
done

passed=0; failed=0
run() {
  out=$("$@" -noshadow -parallel none 2>&1)
  echo "$out"
  line=$(echo "$out" | grep -E "Total: [0-9]+" | tail -1)
  if [ -z "$line" ]; then failed=$((failed + 1)); return; fi
  total=$(echo "$line" | sed -E 's/.*Total: ([0-9]+).*/\1/')
  bad=$(echo "$line" | sed -E 's/.*Errors: ([0-9]+), Failed: ([0-9]+), Skipped: ([0-9]+).*/\1 + \2 + \3/')
  bad=$((bad))
  passed=$((passed + total - bad)); failed=$((failed + bad))
}
run mono "$runner" LansaTraDBTestLib/LansaTraDBTestLib.Tests/bin/Debug/net48/LansaTraDBTestLib.Tests.dll
run xvfb-run -a mono "$runner" SOXBackup/SOXBackup.Tests/bin/Debug/net48/SOXBackup.Tests.dll
echo "$passed passed, $failed failed"
[ "$failed" -eq 0 ]
