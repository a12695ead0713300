#!/bin/sh
# Stand-ins for the vendor's servers and the printer, then runs the given command among them:
#   FTP  ftp.files.example       python3-pyftpdlib on 127.0.0.1:21 (FTP_USER / FTP_PASSWORD), its
#                                 root a fresh folder with data_lib; the folder is in $FTP_ROOT
#   web  www.vendor-site.example  a static HTTP server on 127.0.0.1:80, help under /rakun/help/
#   printer                       CUPS with the CUPS-PDF queue "PDF" as the default printer
# The two names point at 127.0.0.1 through a hosts file bound over /etc/hosts only inside this
# command's own mount namespace. What it starts is stopped when the command ends.
# Usage (as root): stubs/serve.sh COMMAND [ARG...]
here=$(cd "$(dirname "$0")" && pwd)
tmp=$(mktemp -d)
export FTP_ROOT=$tmp/ftp
mkdir -p "$FTP_ROOT/data_lib" "$tmp/web/rakun"
ln -s "$here/../src/help" "$tmp/web/rakun/help"
/usr/bin/python3 -m pyftpdlib -i 127.0.0.1 -p 21 -w -u FTP_USER -P FTP_PASSWORD -d "$FTP_ROOT" >"$tmp/ftp.log" 2>&1 &
pids=$!
/usr/bin/python3 -m http.server -b 127.0.0.1 -d "$tmp/web" 80 >"$tmp/web.log" 2>&1 &
pids="$pids $!"
if ! lpstat -r 2>/dev/null | grep -q "is running"; then
  /usr/sbin/cupsd -f &
  pids="$pids $!"
  for i in 1 2 3 4 5 6 7 8 9 10; do lpstat -r 2>/dev/null | grep -q "is running" && break; sleep 1; done
fi
lpadmin -p PDF -E -v cups-pdf:/ -P /usr/share/ppd/cups-pdf/CUPS-PDF_opt.ppd && lpoptions -d PDF >/dev/null
{ cat /etc/hosts; echo "127.0.0.1 ftp.files.example www.vendor-site.example"; } >"$tmp/hosts"
# Waits (10 s at most) until both servers take connections.
/usr/bin/python3 -c 'import socket, time
for i in range(50):
    try: [socket.create_connection(("127.0.0.1", p)).close() for p in (21, 80)]; break
    except OSError: time.sleep(0.2)'
unshare -m sh -c 'mount --bind "$0" /etc/hosts && exec "$@"' "$tmp/hosts" "$@"
rc=$?
kill $pids 2>/dev/null
wait 2>/dev/null
rm -rf "$tmp"
exit $rc
