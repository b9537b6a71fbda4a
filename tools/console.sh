#!/bin/bash
# Starts the console (026, Interface.exe) in a system tray on display :99 (Xvfb from tools/peers.sh,
# trayer), after registering the plug-in tree's category icons as an installation does
# (HKLM\SOFTWARE\PelveNia\PluginCategoryIcon\<category> = blank.png, shipped in Checks/CategoryIcons).
# The tray's Start/Stop drive the built service (014) through the ServiceController stand-in.
cd "$(dirname "$0")/.."
bash tools/peers.sh start
export DISPLAY=${DISPLAY:-:99}
pgrep -x trayer >/dev/null || (trayer --edge bottom --align right --widthtype pixel --width 200 --heighttype pixel --height 24 >/dev/null 2>&1 &)
reg=${MONO_REGISTRY_PATH:-/etc/mono/registry}/LocalMachine/software/pelvenia
mkdir -p "$reg/plugincategoryicon"
{ echo '<values>'
  for d in "$reg"/plugins/*/; do [ -d "$d" ] && echo "<value name=\"$(basename "$d")\" type=\"string\">blank.png</value>"; done
  echo '</values>'; } >"$reg/plugincategoryicon/values.xml"
export PELVENIA_EXE=${PELVENIA_EXE:-$PWD/014_PelveNia/src/bin/Debug/net48/PelveNia.exe}
cd 026_Interface/src/bin/Debug/net48 && exec mono Interface.exe "$@"
