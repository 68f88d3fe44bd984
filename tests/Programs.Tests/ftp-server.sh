#!/usr/bin/env bash
# Starts the FTP server that AutoUpdate updates from: Debian's vsftpd on 127.0.0.1:21, serving /srv/pelnera-update to
# the user and password that 003_AutoUpdate/src/FormAutoUpdate.vb names. Run as root; safe to run again.
set -eu
dir=/srv/pelnera-update
command -v vsftpd >/dev/null || { apt-get update -qq && DEBIAN_FRONTEND=noninteractive apt-get install -y -qq vsftpd >/dev/null; }
mkdir -p "$dir" /var/run/vsftpd/empty
id clientupdate >/dev/null 2>&1 || useradd -M -d "$dir" -s /usr/sbin/nologin clientupdate
echo 'clientupdate:<password>' | chpasswd
printf 'auth required pam_unix.so\naccount required pam_unix.so\nsession required pam_unix.so\n' > /etc/pam.d/vsftpd-pelnera
cat > /etc/vsftpd-pelnera.conf <<CONF
listen=YES
listen_ipv6=NO
listen_address=127.0.0.1
listen_port=21
background=YES
anonymous_enable=NO
local_enable=YES
write_enable=NO
local_root=$dir
pam_service_name=vsftpd-pelnera
secure_chroot_dir=/var/run/vsftpd/empty
seccomp_sandbox=NO
CONF
ss -ltn | grep -q '127.0.0.1:21 ' || vsftpd /etc/vsftpd-pelnera.conf
for i in $(seq 50); do ss -ltn | grep -q '127.0.0.1:21 ' && exit 0; sleep 0.1; done
echo "vsftpd did not start" >&2; exit 1
