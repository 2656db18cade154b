#!/bin/bash
# Starts the stand-ins for the robot controller: the FTP server and the stand-in controller
# (127.0.0.1 ports 1402 and 1403), both on the controller's disk folder. Safe to run again.
REPO="$(cd "$(dirname "$0")/.." && pwd)"
export CONTROLLER_DISK="${CONTROLLER_DISK:-/tmp/controller-disk}"

if [ ! -d "$CONTROLLER_DISK" ]; then
    mkdir -p "$CONTROLLER_DISK"
    cp -r "$REPO/stubs/disk/." "$CONTROLLER_DISK/"
fi

if [ -f "$REPO/stubs/ftp-server/start.sh" ]; then
    bash "$REPO/stubs/ftp-server/start.sh"
fi

answers() { (exec 3<>"/dev/tcp/127.0.0.1/$1") 2>/dev/null; }

if ! answers 1402; then
    EXE="$REPO/stubs/Controller/bin/Debug/net48/Controller.exe"
    dotnet build "$REPO/stubs/Controller/Controller.vbproj" -nologo -v q >/tmp/controller-build.log 2>&1 \
        || { cat /tmp/controller-build.log; exit 1; }
    nohup setsid mono "$EXE" "$CONTROLLER_DISK" >/tmp/controller.log 2>&1 </dev/null &
    echo $! >/tmp/controller.pid
fi

for i in $(seq 1 60); do
    if answers 1402 && answers 1403; then
        echo "controller stand-in on 127.0.0.1:1402/1403, disk $CONTROLLER_DISK"
        exit 0
    fi
    sleep 1
done
echo "controller stand-in did not start; see /tmp/controller.log" >&2
exit 1
