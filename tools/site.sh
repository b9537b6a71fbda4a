#!/bin/bash
# Assembles the web site folder served by fastcgi-mono-server4: the markup and files of 009_DA/site
# and */site (web.config, Global.asax, App_Data, pages), and every built site assembly in bin/.
# The settings file AppConfig.Config is copied only when the folder has none (it keeps saved settings).
# Usage: tools/site.sh [SITEDIR]   (default /var/lib/pelvenia-site/www)
cd "$(dirname "$0")/.."
dir=${1:-/var/lib/pelvenia-site/www}
mkdir -p "$dir/bin"
for d in 009_DA/site [0-9]*_part/site; do
  [ -d "$d" ] || continue
  (cd "$d" && find . -type f ! -name AppConfig.Config) | while read -r f; do
    mkdir -p "$dir/$(dirname "$f")"; cp "$d/$f" "$dir/$f"
  done
done
[ -f "$dir/AppConfig.Config" ] || cp 009_DA/site/AppConfig.Config "$dir/"
for p in 009_DA/src [0-9]*_part/src; do
  cp $p/bin/Debug/net48/*.dll "$dir/bin/" 2>/dev/null
done
mkdir -p "$dir/HMLogger/Configuration"
