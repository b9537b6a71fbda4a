#!/bin/bash
# Starts (start) the local peers on 127.0.0.1 that the programs and tests talk to. Idempotent.
cd "$(dirname "$0")/.."
[ "$1" = start ] || { echo "usage: tools/peers.sh start"; exit 2; }
# --- POP3 (dovecot) ---
# dovecot-pop3d on 127.0.0.1:110, user pelvenia / password pelvenia, Maildir under /var/lib/pelvenia-pop3.
if ! ss -ltn | grep -q '127.0.0.1:110 '; then
  D=/var/lib/pelvenia-pop3; M=$D/mail/pelvenia/Maildir
  ss -ltn | grep -q '0.0.0.0:110 ' && service dovecot stop >/dev/null 2>&1 # Debian's own instance holds port 110
  mkdir -p $D $M/new $M/cur $M/tmp
  cat > $D/dovecot.conf <<CONF
protocols = pop3
listen = 127.0.0.1
base_dir = $D/run
state_dir = $D/state
log_path = $D/dovecot.log
ssl = no
disable_plaintext_auth = no
first_valid_uid = 8
default_internal_user = mail
default_login_user = mail
passdb {
  driver = passwd-file
  args = scheme=PLAIN username_format=%u $D/users
}
userdb {
  driver = static
  args = uid=mail gid=mail home=$D/mail/%u
}
mail_location = maildir:~/Maildir
CONF
  echo "pelvenia:{PLAIN}pelvenia" > $D/users
  ls $M/new $M/cur | grep -q welcome || printf 'From: peers@localhost\r\nTo: pelvenia@localhost\r\nSubject: Welcome to the local POP3 mailbox\r\nDate: Tue, 15 Dec 2026 01:00:00 +0000\r\n\r\nThis message was put here by tools/peers.sh.\r\n' > $M/new/1000000000.welcome
  chown -R mail:mail $D/mail
  dovecot -c $D/dovecot.conf </dev/null >/dev/null 2>&1
fi
# --- site (fastcgi-mono-server4 + nginx) ---
# The web site on http://127.0.0.1/ (agents: ServerName 127.0.0.1): tools/site.sh assembles
# /var/lib/pelvenia-site/www from the built assemblies and markup; fastcgi-mono-server4 on
# 127.0.0.1:9000 serves it behind nginx on 127.0.0.1:80. Logs in /var/lib/pelvenia-site.
# Its outgoing web requests with no proxy of their own (the SMS test) take http_proxy: the outside services below.
D=/var/lib/pelvenia-site
bash tools/site.sh $D/www
if ! ss -ltn | grep -q '127.0.0.1:9000 '; then
  http_proxy=http://127.0.0.1:3128 no_proxy=127.0.0.1,localhost MONO_IOMAP=all setsid fastcgi-mono-server4 /applications=/:$D/www /socket=tcp:127.0.0.1:9000 >$D/fastcgi.log 2>&1 < /dev/null &
  for i in $(seq 30); do ss -ltn | grep -q '127.0.0.1:9000 ' && break; sleep 0.5; done
fi
if ! ss -ltn | grep -q '127.0.0.1:80 '; then
  ss -ltn | grep -q ':80 ' && service nginx stop >/dev/null 2>&1  # Debian's default site holds *:80
  cat > $D/nginx.conf <<CONF
pid $D/nginx.pid;
error_log $D/nginx-error.log;
events { }
http {
  access_log off;
  client_body_temp_path $D/tmp;
  fastcgi_temp_path $D/tmp;
  server {
    listen 127.0.0.1:80;
    root $D/www;
    location / {
      fastcgi_pass 127.0.0.1:9000;
      fastcgi_read_timeout 600;
      include /etc/nginx/fastcgi_params;
      fastcgi_param PATH_INFO "";
      fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
    }
  }
}
CONF
  mkdir -p $D/tmp; nginx -c $D/nginx.conf
fi
# --- SMTP (exim4) ---
# exim4 on 127.0.0.1:25 accepts mail for any address from this machine and appends it to the
# mbox /var/lib/pelvenia-smtp/mail/mailbox (the e-mail notifier's SMTPServer: 127.0.0.1).
if ! ss -ltn | grep -q '127.0.0.1:25 '; then
  D=/var/lib/pelvenia-smtp
  mkdir -p $D/spool $D/mail && chown Debian-exim:Debian-exim $D/spool $D/mail
  cat > $D/exim.conf <<CONF
primary_hostname = localhost
local_interfaces = 127.0.0.1
daemon_smtp_ports = 25
exim_user = Debian-exim
exim_group = Debian-exim
spool_directory = $D/spool
log_file_path = $D/spool/%slog
keep_environment =
tls_advertise_hosts =
acl_smtp_rcpt = check_rcpt
begin acl
check_rcpt:
  accept hosts = 127.0.0.1
  deny
begin routers
all:
  driver = accept
  transport = mailbox
begin transports
mailbox:
  driver = appendfile
  file = $D/mail/mailbox
  user = Debian-exim
  mode = 0644
CONF
  exim4 -C $D/exim.conf -bd -q1m
  for i in $(seq 20); do ss -ltn | grep -q '127.0.0.1:25 ' && break; sleep 0.5; done
fi
# --- SQL Server stand-in (MariaDB + stubs/SqlServer) ---
# MariaDB (Debian's mariadb-server) with the login sa / PelveNia-sa1, and the TDS stand-in
# stubs/SqlServer on 127.0.0.1:1433 (its App.config Port) handing each batch to it. Log: /var/lib/pelvenia-sqlserver.
if ! mysqladmin ping --silent >/dev/null 2>&1; then
  service mariadb start >/dev/null 2>&1 || (setsid mysqld_safe >/dev/null 2>&1 < /dev/null &)
  for i in $(seq 60); do mysqladmin ping --silent >/dev/null 2>&1 && break; sleep 0.5; done
fi
mysql -e "CREATE USER IF NOT EXISTS 'sa'@'localhost' IDENTIFIED BY 'PelveNia-sa1'; CREATE USER IF NOT EXISTS 'sa'@'127.0.0.1' IDENTIFIED BY 'PelveNia-sa1';
  GRANT ALL PRIVILEGES ON *.* TO 'sa'@'localhost' WITH GRANT OPTION; GRANT ALL PRIVILEGES ON *.* TO 'sa'@'127.0.0.1' WITH GRANT OPTION;"
if ! ss -ltn | grep -q '127.0.0.1:1433 '; then
  D=/var/lib/pelvenia-sqlserver; mkdir -p $D
  [ -f stubs/SqlServer/bin/Debug/net48/SqlServer.exe ] || dotnet build stubs/SqlServer/SqlServer.vbproj -v:q -nologo >/dev/null
  (cd stubs/SqlServer/bin/Debug/net48 && setsid mono SqlServer.exe >$D/sqlserver.log 2>&1 < /dev/null &)
  for i in $(seq 30); do ss -ltn | grep -q '127.0.0.1:1433 ' && break; sleep 0.5; done
fi
# --- local Administrators group (CheckAdminGroup, 011) ---
# Windows' local group "Administrators", which the WinNT:// stand-in (stubs/COM) reads from /etc/group: root is its member.
getent group Administrators >/dev/null || groupadd Administrators
id -nG root | grep -qw Administrators || gpasswd -a root Administrators >/dev/null
# --- Xvfb :99 (console 026: WinForms tests and the tray) ---
# An X server on display :99 for Interface.exe and tests/Console.Tests.
if ! pgrep -f '^Xvfb :99' >/dev/null; then
  rm -f /tmp/.X99-lock /tmp/.X11-unix/X99
  (setsid Xvfb :99 -screen 0 1024x768x24 >/dev/null 2>&1 < /dev/null &)
  for i in $(seq 50); do [ -e /tmp/.X11-unix/X99 ] && break; sleep 0.1; done
fi
# --- outside services (stubs/OutsideServices) ---
# Licence service, SMS gateway and update server as one HTTP proxy on 127.0.0.1:3128 (the callers' proxy
# settings point there); the `net` command (NET SEND) in /usr/local/bin. Records and log: /var/lib/pelvenia-outside.
if ! ss -ltn | grep -q '127.0.0.1:3128 '; then
  D=/var/lib/pelvenia-outside; mkdir -p $D
  [ -f stubs/OutsideServices/bin/Debug/net48/OutsideServices.exe ] || dotnet build stubs/OutsideServices/OutsideServices.vbproj -v:q -nologo >/dev/null
  (cd stubs/OutsideServices/bin/Debug/net48 && setsid mono OutsideServices.exe >$D/outside.log 2>&1 < /dev/null &)
  for i in $(seq 30); do ss -ltn | grep -q '127.0.0.1:3128 ' && break; sleep 0.5; done
fi
ln -sf "$PWD/stubs/OutsideServices/net" /usr/local/bin/net
