#!/bin/sh
# Part of the Sage 300 stand-in (see AccpacCOMAPI.cs): records where Sage's shared data folder (the
# site) is, as Sage's installer does, and writes a sample site there unless one exists.
# Usage: setup-site.sh SITE_FOLDER [SQL_SERVER] [SQL_LOGIN] [SQL_PASSWORD]
#   SQL_SERVER is where the organisations' databases live, e.g. 127.0.0.1,14330.
set -e
site=$(mkdir -p "$1" && cd "$1" && pwd)
server=${2:-127.0.0.1,14330}
login=${3:-sa}
password=${4:-sa}
cat > /tmp/setup-site.$$.cs <<CS
Microsoft.Win32.Registry.SetValue(@"HKEY_LOCAL_MACHINE\SOFTWARE\ACCPAC International, Inc.\ACCPAC\Configuration", "SharedData", @"$site");
CS
csharp /tmp/setup-site.$$.cs
rm -f /tmp/setup-site.$$.cs
[ -f "$site/config.xml" ] || cat > "$site/config.xml" <<XML
<configuration version="6.7A" clientName="Sample Client Ltd." clientID="123456" increasedPasswordComplexity="true" />
XML
[ -f "$site/users.xml" ] || cat > "$site/users.xml" <<XML
<users>
  <user id="ADMIN" name="Administrator" password="ADMIN" />
</users>
XML
[ -f "$site/orgs.xml" ] || cat > "$site/orgs.xml" <<XML
<organizations>
  <organization id="SAMSYS" systemId="SAMSYS" description="Sample System Database" server="$server" database="SAMSYS" signonId="$login" password="$password" />
  <organization id="SAMLTD" systemId="SAMSYS" description="Sample Company Ltd." server="$server" database="SAMLTD" signonId="$login" password="$password" />
  <organization id="SAMINC" systemId="SAMSYS" description="Sample Company Inc." server="$server" database="SAMINC" signonId="$login" password="$password" />
</organizations>
XML
echo "Sage 300 site: $site"
