#!/usr/bin/env bash
# Sets this machine up for ValtaTro: Mono, Xvfb and CUPS from Debian's packages, and three CUPS
# queues that stand in for the restaurant's printers, with a file in /var/spool/valtatro as their
# device; CUPS keeps each job's data in /var/spool/cups/d<job>-001 (PreserveJobFiles):
#   ValtaTro_Receipt  raw queue, for ESC/POS receipts (Kitchen, Receipt)
#   ValtaTro_Label    DYMO label driver with its label paper sizes (Label, LabelWithCode, ...)
#   ValtaTro_Normal   PostScript queue for normal tickets
# It also makes the TLS certificate of the API stand-in (stubs/ApiServer) in /etc/valtatro-api:
# a local CA that this machine and Mono trust, and a certificate for localhost signed by it.
set -e
need=()
command -v mono >/dev/null || need+=(mono-complete)
command -v mono-service >/dev/null || need+=(mono-complete)
command -v cupsd >/dev/null || need+=(cups cups-client cups-bsd)
command -v xvfb-run >/dev/null || need+=(xvfb xauth)
command -v openssl >/dev/null || need+=(openssl)
command -v gs >/dev/null || need+=(ghostscript)
if [ ${#need[@]} -gt 0 ]; then
  apt-get update -qq
  DEBIAN_FRONTEND=noninteractive apt-get install -y -qq "${need[@]}" >/dev/null
fi

grep -q '^FileDevice Yes' /etc/cups/cups-files.conf || echo 'FileDevice Yes' >> /etc/cups/cups-files.conf
grep -q '^PreserveJobFiles Yes' /etc/cups/cupsd.conf || echo 'PreserveJobFiles Yes' >> /etc/cups/cupsd.conf
if pgrep -x cupsd >/dev/null; then pkill -x cupsd; sleep 1; fi
/usr/sbin/cupsd
for i in $(seq 1 30); do lpstat -r 2>/dev/null | grep -q 'is running' && break; sleep 1; done

mkdir -p /var/spool/valtatro && chmod 777 /var/spool/valtatro
add_queue() {
  lpstat -p "$1" >/dev/null 2>&1 || lpadmin -p "$1" -E -v "file:///var/spool/valtatro/$1.out" -m "$2"
}
add_queue ValtaTro_Receipt raw
add_queue ValtaTro_Label drv:///sample.drv/dymo.ppd
add_queue ValtaTro_Normal drv:///sample.drv/generic.ppd
# Mono shares a default printer's cached paper sizes with other printers; a raw default is never cached.
lpadmin -d ValtaTro_Receipt
lpstat -v

cert=/etc/valtatro-api
if [ ! -f $cert/api.pfx ]; then
  mkdir -p $cert
  openssl req -x509 -newkey rsa:2048 -nodes -keyout $cert/ca.key -out $cert/ca.crt -days 3650 -subj "/CN=ValtaTro local CA" 2>/dev/null
  openssl req -newkey rsa:2048 -nodes -keyout $cert/api.key -out $cert/api.csr -subj "/CN=localhost" 2>/dev/null
  printf "subjectAltName=DNS:localhost,IP:127.0.0.1\nextendedKeyUsage=serverAuth\n" > $cert/ext.cnf
  openssl x509 -req -in $cert/api.csr -CA $cert/ca.crt -CAkey $cert/ca.key -CAcreateserial -days 825 -extfile $cert/ext.cnf -out $cert/api.crt 2>/dev/null
  openssl pkcs12 -export -inkey $cert/api.key -in $cert/api.crt -out $cert/api.pfx -passout pass: -keypbe PBE-SHA1-3DES -certpbe PBE-SHA1-3DES -macalg sha1
  cp $cert/ca.crt /usr/local/share/ca-certificates/valtatro-api-ca.crt
  update-ca-certificates >/dev/null 2>&1
  cert-sync /etc/ssl/certs/ca-certificates.crt >/dev/null
fi
