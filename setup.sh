#!/usr/bin/env bash
# Sets up this machine for building, running and testing both programs (run as root):
# Mono, Xvfb, SQLite, Japanese fonts, exim4 (SMTP) and dovecot (POP3) on localhost with four
# test mailboxes, and CUPS with its PDF printer as the default printer.
set -e
export DEBIAN_FRONTEND=noninteractive
apt-get update
apt-get install -y mono-complete xvfb xauth sqlite3 fonts-ipafont-gothic exim4-daemon-light dovecot-pop3d \
  cups printer-driver-cups-pdf
for user in mgwatch mgnotice mgnotice2 mgother; do
  id "$user" >/dev/null 2>&1 || useradd -m "$user"
  echo "$user:${user}pw" | chpasswd
  touch "/var/mail/$user"; chown "$user:mail" "/var/mail/$user"; chmod 660 "/var/mail/$user"
done
service exim4 start || service exim4 restart
service dovecot start || service dovecot restart
service cups start || service cups restart
for i in $(seq 30); do lpstat -r >/dev/null 2>&1 && break; sleep 1; done
lpadmin -p PDF -E -v cups-pdf:/ -P /usr/share/ppd/cups-pdf/CUPS-PDF_opt.ppd
lpadmin -d PDF
