#!/bin/bash
# Assembles the web site folder served by fastcgi-mono-server4: the markup and files of 009_DA/site
# and */site (web.config, Global.asax, App_Data, pages), and every built site assembly in bin/.
# Files newer than the copy are copied (a rewrite would restart the site); AppConfig.Config only when
# the folder has none (it keeps the saved settings), and then the running site is restarted to read it.
# Usage: tools/site.sh [SITEDIR]   (default /var/lib/pelvenia-site/www)
cd "$(dirname "$0")/.."
dir=${1:-/var/lib/pelvenia-site/www}
mkdir -p "$dir/bin"
for d in 009_DA/site [0-9]*_part/site; do
  [ -d "$d" ] || continue
  (cd "$d" && find . -type f ! -name AppConfig.Config) | while read -r f; do
    mkdir -p "$dir/$(dirname "$f")"; cp -u "$d/$f" "$dir/$f"
  done
done
[ -f "$dir/AppConfig.Config" ] || { cp 009_DA/site/AppConfig.Config "$dir/"; touch "$dir/web.config"; }
for p in 009_DA/src [0-9]*_part/src; do
  cp -u $p/bin/Debug/net48/*.dll "$dir/bin/" 2>/dev/null
done
mkdir -p "$dir/HMLogger/Configuration"
# the images the code names (trees take theirs from ImagesBaseDir="~/App_Themes/Theme1/Images/"): blank ones
img="$dir/App_Themes/Theme1/Images"; mkdir -p "$img"
for n in PC Group Recovers Warning Criticle blue green star xpAdmin Config search Software DISK24 Loading; do
  cp -u resources/blank.png "$img/$n.gif"
done
cp -u resources/blank.png "$img/printer.png"; cp -u resources/blank.ico "$img/view.ico"; cp -u resources/blank.ico "$img/edit.ico"
