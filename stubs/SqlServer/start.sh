#!/bin/bash
# Part of the SQL Server stand-in (see Program.cs): builds it when needed and starts it in the
# background on 127.0.0.1. Usage: start.sh DATA_FOLDER [PORT] [SA_PASSWORD]
# Stop it with: kill $(cat DATA_FOLDER/server.pid)
set -e
here=$(cd "$(dirname "$0")" && pwd)
data=$(mkdir -p "$1" && cd "$1" && pwd)
port=${2:-14330}
password=${3:-sa}
dll="$here/bin/Release/net10.0/SqlServerStandIn.dll"
[ -f "$dll" ] || dotnet build -nologo -v q -c Release "$here/SqlServerStandIn.csproj" >/dev/null
nohup dotnet "$dll" --port "$port" --data "$data" --user sa --password "$password" > "$data/server.log" 2>&1 &
echo $! > "$data/server.pid"
for i in $(seq 1 100); do
  (exec 3<>"/dev/tcp/127.0.0.1/$port") 2>/dev/null && exit 0
  sleep 0.2
done
echo "The SQL Server stand-in did not start; see $data/server.log" >&2
exit 1
