#!/usr/bin/env bash
# tests/servers/smtp.sh start|stop
# Local SMTP server for trouble reports sent through EmailSend (ModCommon.ProgramDivisionsAndMail.vb): Debian's aiosmtpd on
# 127.0.0.1:587 with STARTTLS required, a certificate from a CA made here at start and trusted by Mono
# for this HOME only (cert-sync --user), and a hosts entry that points the host EmailSend names here.
# Messages land in the maildir $STATE/mail (new/). stop ends the server and undoes the hosts entry and
# the CA trust. Run as root (port 587, /etc/hosts) with the same HOME for start, the tests and stop.
set -u
HOST=sm04.internetmailserver.net
STATE="${TMPDIR:-/tmp}/updatemanager-smtp"
MARK="# updatemanager-smtp"
MONO_STORES=("$HOME/.config/.mono/new-certs/Trust" "$HOME/.config/.mono/certs/Trust")

stop() {
  if [ -f "$STATE/server.pid" ]; then
    kill "$(cat "$STATE/server.pid")" 2>/dev/null
    for _ in $(seq 20); do kill -0 "$(cat "$STATE/server.pid")" 2>/dev/null || break; sleep 0.2; done
  fi
  if grep -q "$MARK" /etc/hosts; then
    # Rewritten in place: /etc/hosts may be a mount point that cannot be replaced.
    grep -v "$MARK" /etc/hosts > "$STATE/hosts" && cat "$STATE/hosts" > /etc/hosts
  fi
  # cert-sync only adds, so the files it added to Mono's stores are removed by name.
  [ -f "$STATE/trusted" ] && xargs -r -d '\n' rm -f < "$STATE/trusted"
  rm -rf "$STATE"
}

start() {
  stop
  mkdir -p "$STATE/pki" && cd "$STATE/pki" || exit 1
  openssl req -x509 -newkey rsa:2048 -nodes -keyout ca.key -out ca.crt -days 30 -subj "/CN=UpdateManager Test CA" \
    -addext "basicConstraints=critical,CA:TRUE" -addext "keyUsage=critical,keyCertSign,cRLSign" 2>/dev/null || exit 1
  openssl req -newkey rsa:2048 -nodes -keyout server.key -out server.csr -subj "/CN=$HOST" 2>/dev/null || exit 1
  printf 'basicConstraints=CA:FALSE\nkeyUsage=critical,digitalSignature,keyEncipherment\nextendedKeyUsage=serverAuth\nsubjectAltName=DNS:%s\n' "$HOST" > server.ext
  openssl x509 -req -in server.csr -CA ca.crt -CAkey ca.key -CAcreateserial -out server.crt -days 30 -sha256 -extfile server.ext 2>/dev/null || exit 1

  # Mono 6.8's SmtpClient speaks only TLS 1.0, which OpenSSL 3 refuses by default.
  printf '%s\n' 'openssl_conf = openssl_init' '[openssl_init]' 'ssl_conf = ssl_sect' '[ssl_sect]' \
    'system_default = system_default_sect' '[system_default_sect]' 'MinProtocol = TLSv1' 'CipherString = DEFAULT@SECLEVEL=0' > openssl.cnf

  find "${MONO_STORES[@]}" -type f 2>/dev/null | sort > before
  cert-sync --quiet --user ca.crt >/dev/null || exit 1
  find "${MONO_STORES[@]}" -type f 2>/dev/null | sort | comm -13 before - > "$STATE/trusted"

  echo "127.0.0.1 $HOST $MARK" >> /etc/hosts

  # aiosmtpd's command line (maildir handler, STARTTLS required) advertises AUTH after STARTTLS but
  # has no option for an authenticator, so every AUTH fails and Mono, which sends EmailSend's
  # credentials, gives up. The only addition here: an authenticator for those credentials.
  OPENSSL_CONF="$STATE/pki/openssl.cnf" nohup /usr/bin/python3 -c '
import sys, aiosmtpd.main as m
from aiosmtpd.smtp import SMTP, AuthResult, LoginPassword
def check(server, session, envelope, mechanism, data):
    return AuthResult(success=isinstance(data, LoginPassword) and data.login == b"SMTP_USER_PLACEHOLDER" and data.password == b"SMTP_PASSWORD_PLACEHOLDER")
m.SMTP = lambda *a, **k: SMTP(*a, authenticator=check, auth_required=True, **k)
m.main(sys.argv[1:])' -n -l 127.0.0.1:587 --tlscert server.crt --tlskey server.key \
    -c aiosmtpd.handlers.Mailbox "$STATE/mail" > "$STATE/server.log" 2>&1 &
  echo $! > "$STATE/server.pid"
  for _ in $(seq 50); do
    (exec 3<>/dev/tcp/127.0.0.1/587) 2>/dev/null && return 0
    sleep 0.2
  done
  echo "smtp.sh: server did not start" >&2; cat "$STATE/server.log" >&2; exit 1
}

case "${1:-}" in
  start) start ;;
  stop) stop ;;
  *) sed -n '2p' "$0"; exit 2 ;;
esac
