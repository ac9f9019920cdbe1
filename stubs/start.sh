#!/usr/bin/env bash
# Starts the servers that stand in for the ERP's: MariaDB for its SQL database (database, user and
# tables of schema.sql) and aiosmtpd for its mail server, which stores each message in $MAILDIR/new.
set -e
DB=galvotia DBUSER=galvotia DBPASSWORD=galvotia
SMTPPORT=2525 MAILDIR=${TMPDIR:-/tmp}/galvoTia-mail
service mariadb start
mariadb -uroot -e "CREATE DATABASE IF NOT EXISTS $DB; CREATE USER IF NOT EXISTS '$DBUSER'@'localhost' IDENTIFIED BY '$DBPASSWORD'; GRANT ALL ON $DB.* TO '$DBUSER'@'localhost';"
mariadb -uroot "$DB" < "$(dirname "$0")/schema.sql"
mkdir -p "$MAILDIR"/{cur,new,tmp}
if ! (: </dev/tcp/127.0.0.1/$SMTPPORT) 2>/dev/null; then
  nohup /usr/bin/python3 -m aiosmtpd -n -l 127.0.0.1:$SMTPPORT -c aiosmtpd.handlers.Mailbox "$MAILDIR" >/dev/null 2>&1 &
  for i in $(seq 50); do (: </dev/tcp/127.0.0.1/$SMTPPORT) 2>/dev/null && exit 0; sleep 0.2; done
  echo "SMTP server did not start" >&2; exit 1
fi
