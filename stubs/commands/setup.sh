#!/bin/sh
# Records this folder as 7-Zip's installation folder in the registry, as 7-Zip's installer does,
# so the program finds the 7z.exe stand-in here. Put this folder on PATH for net and xdg-open.
here=$(cd "$(dirname "$0")" && pwd)
printf '%s\n' "Microsoft.Win32.Registry.SetValue(@\"HKEY_LOCAL_MACHINE\\SOFTWARE\\7-Zip\", \"Path\", @\"$here\");" > /tmp/7zip-setup.$$.cs
csharp /tmp/7zip-setup.$$.cs
rm -f /tmp/7zip-setup.$$.cs
