#!/bin/bash
# Stands in for the controller's FTP server: Debian's pyftpdlib on 127.0.0.1:21, anonymous with
# write access, serving the folder given as $1 (default $CONTROLLER_DISK or /tmp/controller-disk).
# Starts it in the background and returns once the port answers; does nothing if one already runs.
DISK="${1:-${CONTROLLER_DISK:-/tmp/controller-disk}}"
answers() { (exec 3<>/dev/tcp/127.0.0.1/21) 2>/dev/null; }
if answers; then exit 0; fi
/usr/bin/python3 -c 'import pyftpdlib' 2>/dev/null || apt-get install -y python3-pyftpdlib >/dev/null
mkdir -p "$DISK"
nohup setsid /usr/bin/python3 -m pyftpdlib -i 127.0.0.1 -p 21 -w -d "$DISK" \
    >"${FTP_SERVER_LOG:-/tmp/ftp-server.log}" 2>&1 </dev/null &
for i in $(seq 50); do
    answers && exit 0
    sleep 0.2
done
echo "FTP server did not start, see ${FTP_SERVER_LOG:-/tmp/ftp-server.log}" >&2
exit 1
