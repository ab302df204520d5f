#!/usr/bin/env bash
# Stands in for a therapy device plugged into a serial port: builds the device stand-in
# (DeviceStandIn.vbproj) and the pty shim (ptyshim.c), makes a pseudo-terminal pair with socat,
# exposes the program's end as a serial port that Mono's SerialPort.GetPortNames lists
# (default /dev/ttyUSB9) and starts the stand-in on the other end.
#
# Usage:
#   run-device.sh DEVICE [options] [-- COMMAND ARGS...]
#     DEVICE        autotrend | vett2 | monolevel (folders under devices/, copied fresh to a work
#                   folder at each start) or the path of a state folder (used in place, so what
#                   the program writes stays there)
#   options:
#     --port PATH   serial port name the program sees (default /dev/ttyUSB9)
#     --keep        keep the work copy of a DEVICE folder from the last start (default: fresh copy)
#     --reset       rebuild the state files (*.bin) from the description files
#     --set K=V     override a device.ini setting (e.g. --set serial=AT0001, --set software=1.760)
#     --background  start and return; stop later with: run-device.sh --stop [--port PATH]
#     --quiet       no protocol log from the stand-in
#   -- COMMAND      run COMMAND (e.g. mono ObdeRa.exe) with LD_PRELOAD set to the shim while the
#                   device is attached; everything is stopped when COMMAND ends.
#   run-device.sh --stop [--port PATH]
#   run-device.sh --unplug [--port PATH]   the device stops answering (the port stays)
#   run-device.sh --replug [--port PATH]   the device answers again (same state folder)
#
# Without COMMAND and without --background the device runs in the foreground until Ctrl-C.
# Programs that open the port under Mono need LD_PRELOAD=<work>/libptyshim.so (printed below).
set -euo pipefail

HERE="$(cd "$(dirname "${BASH_SOURCE[0]}")" && pwd)"
BASE="${STANDIN_WORK:-/tmp/obdera-standin}"
PORT=/dev/ttyUSB9
DEVICE=""
KEEP=0
BACKGROUND=0
STOP=0
UNPLUG=0
REPLUG=0
STANDIN_ARGS=()
COMMAND=()

while [ $# -gt 0 ]; do
    case "$1" in
        --port) PORT="$2"; shift 2 ;;
        --keep) KEEP=1; shift ;;
        --reset) STANDIN_ARGS+=(--reset); shift ;;
        --set) STANDIN_ARGS+=(--set "$2"); shift 2 ;;
        --quiet) STANDIN_ARGS+=(--quiet); shift ;;
        --background) BACKGROUND=1; shift ;;
        --stop) STOP=1; shift ;;
        --unplug) UNPLUG=1; shift ;;
        --replug) REPLUG=1; shift ;;
        --) shift; COMMAND=("$@"); break ;;
        -*) echo "unknown option $1" >&2; exit 2 ;;
        *) DEVICE="$1"; shift ;;
    esac
done

WORK="$BASE/$(basename "$PORT")"
mkdir -p "$WORK"

stop_all() {
    if [ -f "$WORK/pids" ]; then
        while read -r pid; do
            [ -n "$pid" ] && kill "$pid" 2>/dev/null || true
        done < "$WORK/pids"
        rm -f "$WORK/pids"
    fi
    if [ -L "$PORT" ]; then rm -f "$PORT"; fi
}

if [ "$STOP" = 1 ]; then
    stop_all
    echo "stopped the stand-in on $PORT"
    exit 0
fi

# The stand-in process is the last line of the pid file; socat and the holder keep the port.
if [ "$UNPLUG" = 1 ]; then
    pid="$(tail -n 1 "$WORK/pids")"
    kill "$pid" 2>/dev/null || true
    echo "device on $PORT unplugged (no answers any more)"
    exit 0
fi
if [ "$REPLUG" = 1 ]; then
    bash "$WORK/standin.cmd" </dev/null >/dev/null 2>>"$WORK/device.log" &
    sed -i '$ d' "$WORK/pids"
    echo $! >> "$WORK/pids"
    echo "device on $PORT plugged in again"
    exit 0
fi

if [ -z "$DEVICE" ]; then
    sed -n '2,26p' "$0" | sed 's/^# \{0,1\}//'
    exit 2
fi

# A stand-in left from an earlier start on the same port goes first.
stop_all

# 1. Build the stand-in and the shim (output outside the source tree).
# (one build at a time; each port runs its own copy, so a rebuild never touches a running one)
(
    flock 9
    unset LD_PRELOAD  # the shim is built below; a caller may already preload it
    dotnet build "$HERE/DeviceStandIn.vbproj" -nologo -v q -clp:NoSummary \
        -p:BaseIntermediateOutputPath="$BASE/build/obj/" -o "$BASE/build/bin" >"$BASE/build.log" 2>&1 \
        || { cat "$BASE/build.log" >&2; echo "building the stand-in failed" >&2; exit 1; }
    gcc -shared -fPIC -o "$BASE/libptyshim.so.new" "$HERE/ptyshim.c" -ldl
    mv -f "$BASE/libptyshim.so.new" "$BASE/libptyshim.so"
) 9>"$BASE/build.lock" || exit 1
cp "$BASE/build/bin/DeviceStandIn.exe" "$WORK/DeviceStandIn.exe"

# 2. The state folder.
if [ -d "$DEVICE" ]; then
    STATE="$(cd "$DEVICE" && pwd)"
elif [ -d "$HERE/devices/$DEVICE" ]; then
    STATE="$WORK/state-$DEVICE"
    if [ "$KEEP" = 0 ] || [ ! -d "$STATE" ]; then
        rm -rf "$STATE"
        cp -r "$HERE/devices/$DEVICE" "$STATE"
    fi
else
    echo "no device '$DEVICE' (known: $(ls "$HERE/devices" | tr '\n' ' '))" >&2
    exit 2
fi

# 3. The pseudo-terminal pair: prog-tty for the program, dev-tty for the stand-in.
rm -f "$WORK/prog-tty" "$WORK/dev-tty"
socat pty,raw,echo=0,link="$WORK/prog-tty" pty,raw,echo=0,link="$WORK/dev-tty" 2>"$WORK/socat.log" &
echo $! > "$WORK/pids"
for _ in $(seq 50); do
    [ -e "$WORK/prog-tty" ] && [ -e "$WORK/dev-tty" ] && break
    sleep 0.1
done
PROG_PTS="$(readlink -f "$WORK/prog-tty")"
DEV_PTS="$(readlink -f "$WORK/dev-tty")"

# Keep the program's end open all the time, so that the program closing and reopening the port
# (search, reconnect) does not end socat.
sleep infinity 3<>"$PROG_PTS" &
echo $! >> "$WORK/pids"

# The name Mono's SerialPort.GetPortNames lists (it scans /dev/ttyS*, ttyUSB*, ttyACM*).
ln -sfn "$PROG_PTS" "$PORT"

# 4. The stand-in on the device's end (the command is kept for --replug).
printf 'exec mono %q --state %q --line %q' "$WORK/DeviceStandIn.exe" "$STATE" "$DEV_PTS" > "$WORK/standin.cmd"
for a in ${STANDIN_ARGS[@]+"${STANDIN_ARGS[@]}"}; do printf ' %q' "$a" >> "$WORK/standin.cmd"; done
if [ "$BACKGROUND" = 1 ] && [ "${#COMMAND[@]}" = 0 ]; then
    mono "$WORK/DeviceStandIn.exe" --state "$STATE" --line "$DEV_PTS" ${STANDIN_ARGS[@]+"${STANDIN_ARGS[@]}"} \
        </dev/null >/dev/null 2>"$WORK/device.log" &
else
    mono "$WORK/DeviceStandIn.exe" --state "$STATE" --line "$DEV_PTS" ${STANDIN_ARGS[@]+"${STANDIN_ARGS[@]}"} \
        </dev/null 2> >(tee "$WORK/device.log" >&2) &
fi
echo $! >> "$WORK/pids"
sleep 1

echo "stand-in device '$DEVICE' attached at serial port: $PORT"
echo "state folder: $STATE"
echo "log: $WORK/device.log"
echo "start programs with: LD_PRELOAD=$BASE/libptyshim.so"

if [ "${#COMMAND[@]}" -gt 0 ]; then
    trap stop_all EXIT
    LD_PRELOAD="$BASE/libptyshim.so" "${COMMAND[@]}"
elif [ "$BACKGROUND" = 0 ]; then
    trap stop_all EXIT
    echo "(Ctrl-C stops the stand-in)"
    wait
fi
