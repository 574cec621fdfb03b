#!/usr/bin/env bash
# Stands in for the company's mail server: a local SMTP sink (Debian's python3-aiosmtpd) on
# 127.0.0.1 that stores every delivered mail, envelope recipients in X-RcptTo, in a Maildir.
# Usage: sink.sh start|stop   (SMTP_SINK_PORT, default 2525; SMTP_SINK_DIR, default /tmp/smtp-sink)
port=${SMTP_SINK_PORT:-2525}
dir=${SMTP_SINK_DIR:-/tmp/smtp-sink}
pidfile="$dir/sink.pid"
case "$1" in
  start)
    mkdir -p "$dir/maildir/cur" "$dir/maildir/new" "$dir/maildir/tmp"
    if [ -f "$pidfile" ] && kill -0 "$(cat "$pidfile")" 2>/dev/null; then exit 0; fi
    nohup /usr/bin/python3 -m aiosmtpd -n -l "127.0.0.1:$port" -c aiosmtpd.handlers.Mailbox "$dir/maildir" >"$dir/sink.log" 2>&1 &
    echo $! >"$pidfile"
    for i in $(seq 50); do
      (exec 3<>"/dev/tcp/127.0.0.1/$port") 2>/dev/null && exit 0
      sleep 0.1
    done
    echo "SMTP-Sink startet nicht, siehe $dir/sink.log" >&2; exit 1 ;;
  stop)
    [ -f "$pidfile" ] && kill "$(cat "$pidfile")" 2>/dev/null
    rm -f "$pidfile" ;;
  *) echo "usage: $0 start|stop" >&2; exit 2 ;;
esac
