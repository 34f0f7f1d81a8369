#!/bin/bash
# Installs and starts INN (Debian's inn2) on this machine as a news server for TalmeZo's tests
# and for trying the program by hand. Run as root. Safe to run again: what is already there and
# running is left alone, and daemons that have stopped are started again.
#
#   127.0.0.1:1119  reader daemon (nnrpd): reading and posting without login
#   127.0.0.1:1120  reader daemon (nnrpd): "480" until AUTHINFO USER tester / AUTHINFO PASS secret
#   port 119        innd itself; it takes connections from this machine as a feeding peer,
#                   so newsreaders use 1119 or 1120
#   groups          misc.test and misc.demo, posting allowed
#
# An article posted without a Date header gets one from INN ending in " (UTC)", which the
# program cannot parse, so test articles carry their own Date header. With artcutoff 0 (set
# below) an old date is accepted; a date more than a day ahead is still refused.
set -euo pipefail

NEWSBIN=/usr/lib/news/bin
ETC=/etc/news
OPEN_PORT=1119
AUTH_PORT=1120
TEST_USER=tester
TEST_PASS=secret
NEWSGROUPS="misc.test misc.demo"
PASSWD=$ETC/passwd.$TEST_USER

LOG=$(mktemp); trap 'rm -f "$LOG"' EXIT
log() { echo "inn.sh: $*"; }
die() { echo "inn.sh: $*" >&2; exit 1; }
as_news() { su news -s /bin/sh -c "$1"; }
# Runs a command that may leave daemons behind: they get no hold on this script's output, so a
# caller reading it through a pipe is not kept waiting. Shows the output if the command fails.
quietly() { "$@" >"$LOG" 2>&1 </dev/null || { cat "$LOG" >&2; return 1; }; }

[ "$(id -u)" = 0 ] || die "must be run as root"

# 1. Install inn2. Its configure step fails until inn.conf names a domain.
installed() { dpkg-query -W -f='${Status}' inn2 2>/dev/null | grep -q 'install ok installed'; }
if ! installed; then
    log "installing inn2"
    export DEBIAN_FRONTEND=noninteractive
    apt-cache policy inn2 2>/dev/null | grep -q 'Candidate: [0-9]' || apt-get update
    if ! apt-get install -y inn2 && [ ! -f $ETC/inn.conf ]; then
        apt-get update
        apt-get install -y inn2 || [ -f $ETC/inn.conf ] || die "apt-get install inn2 failed"
    fi
fi
if ! grep -q '^domain:' $ETC/inn.conf; then
    sed -i 's/^#domain:.*/domain: localdomain/' $ETC/inn.conf
    grep -q '^domain:' $ETC/inn.conf || echo 'domain: localdomain' >> $ETC/inn.conf
fi
if ! installed; then
    dpkg --configure -a
    installed || die "inn2 is not configured"
fi

RUNDIR=$($NEWSBIN/innconfval pathrun)
innd_up() { as_news "$NEWSBIN/ctlinnd -t 5 mode" >/dev/null 2>&1; }
# The pid in $RUNDIR/$1 if that process is running $2 (not a zombie: this machine's init may be
# slow to reap them, and a zombie's pid still answers kill -0).
live_pid() {
    local pid
    pid=$(cat "$RUNDIR/$1" 2>/dev/null) && [ -n "$pid" ] \
        && grep -qa "$2" "/proc/$pid/cmdline" 2>/dev/null && echo "$pid"
}
# Ends the process named by a pid file (one this script's daemons left) and waits for it.
stop_pid() {
    local pid
    pid=$(live_pid "$1" "$2") || return 0
    kill "$pid" 2>/dev/null || true
    for _ in $(seq 60); do live_pid "$1" "$2" >/dev/null || return 0; sleep 1; done
    die "$2 (pid $pid) did not stop"
}

# Test articles may carry old, fixed dates: with artcutoff 0 neither nnrpd ("441 Article posted
# too far in the past") nor innd refuses an article for its age. Both read inn.conf only when
# they start, so daemons already running are stopped here and started again below.
if ! grep -Eq '^artcutoff:[[:space:]]*0[[:space:]]*$' $ETC/inn.conf; then
    log "setting artcutoff: 0 in inn.conf"
    if grep -q '^artcutoff:' $ETC/inn.conf; then
        sed -i 's/^artcutoff:.*/artcutoff:                   0/' $ETC/inn.conf
    else
        echo 'artcutoff:                   0' >> $ETC/inn.conf
    fi
    stop_pid nnrpd-$OPEN_PORT.pid nnrpd
    stop_pid nnrpd-$AUTH_PORT.pid nnrpd
    if innd_up; then
        log "stopping innd"
        as_news "$NEWSBIN/ctlinnd -t 20 shutdown 'inn.sh: inn.conf changed'" >/dev/null || true
    fi
    stop_pid innd.pid innd
fi

# 2. innd, started by rc.news, which also starts innwatch.
innd_ready() {   # true once innd answers; false when it does not and no innd is running
    for _ in $(seq 60); do
        innd_up && return 0
        live_pid innd.pid innd >/dev/null || return 1
        sleep 1
    done
    die "innd is running but does not answer ctlinnd"
}
if ! innd_ready; then
    log "starting innd"
    stop_pid innwatch.pid innwatch   # left from innd's last start; rc.news starts a new one
    # rc.news will not start innd while the pid file names a process, even a zombie.
    pid=$(cat "$RUNDIR/innd.pid" 2>/dev/null || true)
    if [ -n "$pid" ] && kill -0 "$pid" 2>/dev/null; then rm -f "$RUNDIR/innd.pid"; fi
    quietly as_news $NEWSBIN/rc.news || die "rc.news failed"
    for _ in $(seq 60); do innd_up && break; sleep 1; done
    innd_up || die "innd did not start (see /var/log/news/news.notice and news.err)"
fi

# 3. Groups, posting allowed ("y").
ACTIVE=$($NEWSBIN/innconfval pathdb)/active
for g in $NEWSGROUPS; do
    if ! grep -q "^$g " "$ACTIVE"; then
        log "creating group $g"
        as_news "$NEWSBIN/ctlinnd newgroup $g y $TEST_USER" >/dev/null
        grep -q "^$g " "$ACTIVE" || die "group $g was not created"
    fi
done

# 4. Reader daemons, each with its own readers.conf (nnrpd -c); the password is checked by
# ckpasswd against a file of user:crypt(3) hash lines.
HASH=$(perl -e 'print crypt($ARGV[0], q($6$talmezo$))' "$TEST_PASS")
printf '%s:%s\n' "$TEST_USER" "$HASH" > $PASSWD.new
chown root:news $PASSWD.new
chmod 640 $PASSWD.new
mv $PASSWD.new $PASSWD

cat > $ETC/readers-open.conf <<CONF
# Written by TalmeZo's .ci/inn.sh for nnrpd on port $OPEN_PORT: reading and posting without login.
auth "local" {
    hosts: "127.0.0.1, ::1, localhost"
    default: "<local>"
}
access "local" {
    users: "<local>"
    newsgroups: "*"
    access: RP
}
CONF
cat > $ETC/readers-auth.conf <<CONF
# Written by TalmeZo's .ci/inn.sh for nnrpd on port $AUTH_PORT: nothing before AUTHINFO USER/PASS,
# which ckpasswd checks against $PASSWD; then reading and posting.
auth "local" {
    hosts: "127.0.0.1, ::1, localhost"
    auth: "ckpasswd -f $PASSWD"
}
access "$TEST_USER" {
    users: "$TEST_USER"
    newsgroups: "*"
    access: RP
}
CONF

# The first line the server on port $1 of this machine sends, or nothing.
greeting() {
    local line=
    { exec 3<>"/dev/tcp/127.0.0.1/$1"; } 2>/dev/null || return 0
    IFS= read -r -t 8 line <&3 || true
    printf 'QUIT\r\n' >&3 2>/dev/null || true
    exec 3<&-
    printf '%s\n' "${line%$'\r'}"
}
for port_conf in "$OPEN_PORT readers-open.conf" "$AUTH_PORT readers-auth.conf"; do
    read -r port conf <<<"$port_conf"
    if [ -z "$(greeting "$port")" ]; then
        log "starting nnrpd on 127.0.0.1:$port ($ETC/$conf)"
        stop_pid nnrpd-$port.pid nnrpd
        quietly as_news "$NEWSBIN/nnrpd -D -b 127.0.0.1 -p $port -c $ETC/$conf" \
            || die "nnrpd on port $port failed"
    fi
done

# 5. Both answer with a 200 greeting (posting allowed; on 1120 once logged in).
for port in $OPEN_PORT $AUTH_PORT; do
    line=
    for _ in $(seq 30); do
        line=$(greeting "$port")
        case $line in 200*) break ;; esac
        sleep 1
    done
    case $line in
        200*) log "127.0.0.1:$port: $line" ;;
        *) die "127.0.0.1:$port: no 200 greeting (got '$line')" ;;
    esac
done
