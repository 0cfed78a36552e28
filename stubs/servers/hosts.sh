#!/usr/bin/env bash
# Stand-in for the outside world's DNS: points the host names the program names (the Office 365
# SMTP server, the update FTP site, the database server of the default settings) at 127.0.0.1,
# where smtp.sh and ftp.sh listen. Adds only the /etc/hosts lines that are missing.
set -e
for h in smtp.office365.com ftp.updates.example www.updates.example dbserver.example; do
  awk -v h="$h" '$1 == "127.0.0.1" { for (i = 2; i <= NF; i++) if ($i == h) f = 1 } END { exit !f }' /etc/hosts ||
    echo "127.0.0.1 $h" >> /etc/hosts
done
