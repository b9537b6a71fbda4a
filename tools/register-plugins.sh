#!/bin/bash
# Registers the built check plug-ins as an installer would: HKLM\Software\PelveNia\Plugins\<Category>
# holds <Name> = <DLL path>, which PluginEngine (033) reads in the service and in the console.
# Mono keeps HKLM in files (as root: /etc/mono/registry/LocalMachine, key names in lower case), so each
# category's values.xml is written here; it then holds the built plug-ins of this list in that category.
# A plug-in whose DLL is not built is left out. Usage: bash tools/register-plugins.sh
cd "$(dirname "$0")/.."
root=${MONO_REGISTRY_PATH:-/etc/mono/registry}/LocalMachine/software/pelvenia/plugins
# Name|Category|DLL (the console's categories: Performance, DB, Mail, Connectivity, Security, Other)
list="CheckFolderChanges|Security|003_HMPlugin/src/bin/Debug/net48/CheckFolderChanges.dll
CheckMSSQL|DB|004_HMPlugin/src/bin/Debug/net48/CheckMSSQL.dll
CheckNTBackup|Other|005_HMPlugin/src/bin/Debug/net48/CheckNTBackup.dll
CheckPageFaults|Performance|007_HMPlugin/src/bin/Debug/net48/CheckPageFaults.dll
CheckSchedTasks|Other|010_HMPlugin/src/bin/Debug/net48/CheckSchedTasks.dll
CheckAdminGroup|Security|011_HMPlugin/src/bin/Debug/net48/CheckAdminGroup.dll
CheckNetwork|Connectivity|012_HMPlugin/src/bin/Debug/net48/CheckNetwork.dll
CheckSmtp|Mail|017_HMPlugin/src/bin/Debug/net48/CheckSmtp.dll
CheckServices|Other|023_HMPlugin/src/bin/Debug/net48/CheckServices.dll
CheckPing|Connectivity|024_HMPlugin/src/bin/Debug/net48/CheckPing.dll
CheckMalwareProcess|Security|025_HMPlugin/src/bin/Debug/net48/CheckMalwareProcess.dll
CheckDisk|Performance|027_HMPlugin/src/bin/Debug/net48/CheckDisk.dll
CheckInstalledSW|Security|028_HMPlugin/src/bin/Debug/net48/CheckInstalledSW.dll"
for category in Performance DB Mail Connectivity Security Other; do
  values=""
  while IFS='|' read -r name cat dll; do
    [ "$cat" = "$category" ] && [ -f "$dll" ] && values+="<value name=\"$name\" type=\"string\">$PWD/$dll</value>"$'\n'
  done <<<"$list"
  [ -n "$values" ] || continue
  mkdir -p "$root/${category,,}"
  printf '<values>\n%s</values>\n' "$values" >"$root/${category,,}/values.xml"
  echo "$category: $(echo "$values" | grep -o 'name="[^"]*"' | cut -d'"' -f2 | tr '\n' ' ')"
done
# An installer also writes the product's own entry under HKLM\Software\Microsoft\Windows\CurrentVersion\Uninstall
# (which Windows always has; CheckInstalledSW, 028, lists it).
un=${MONO_REGISTRY_PATH:-/etc/mono/registry}/LocalMachine/software/microsoft/windows/currentversion/uninstall/pelvenia
mkdir -p "$un"
printf '<values>\n<value name="DisplayName" type="string">PelveNia</value>\n<value name="DisplayVersion" type="string">4.0.0.0</value>\n<value name="InstallLocation" type="string">%s</value>\n</values>\n' "$PWD/014_PelveNia/src/bin/Debug/net48" >"$un/values.xml"
