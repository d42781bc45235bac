#!/bin/bash
# Part of the SQL Server stand-in (see Program.cs): builds it when needed and starts it in the
# background on 127.0.0.1 and records its instance (STANDIN) in the registry, where SQL Server's
# setup records the instances of a computer. Usage: start.sh DATA_FOLDER [PORT] [SA_PASSWORD]
# Stop it with: kill $(cat DATA_FOLDER/server.pid)
set -e
here=$(cd "$(dirname "$0")" && pwd)
data=$(mkdir -p "$1" && cd "$1" && pwd)
port=${2:-14330}
password=${3:-sa}
dll="$here/bin/Release/net10.0/SqlServerStandIn.dll"
if (exec 3<>"/dev/tcp/127.0.0.1/$port") 2>/dev/null; then echo "Port $port is in use already." >&2; exit 1; fi
dotnet build -nologo -v q -c Release "$here/SqlServerStandIn.csproj" >/dev/null
echo 'Microsoft.Win32.Registry.SetValue(@"HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Microsoft SQL Server\Instance Names\SQL", "STANDIN", "MSSQL15.STANDIN");' > "$data/register.cs"
csharp "$data/register.cs"
nohup dotnet "$dll" --port "$port" --data "$data" --user sa --password "$password" > "$data/server.log" 2>&1 &
echo $! > "$data/server.pid"
for i in $(seq 1 100); do
  (exec 3<>"/dev/tcp/127.0.0.1/$port") 2>/dev/null && exit 0
  sleep 0.2
done
echo "The SQL Server stand-in did not start; see $data/server.log" >&2
exit 1
