#!/usr/bin/env bash
# Stands in for an SD card in a card reader: makes a small file-system image, mounts it (loop
# mount) at a mount point named THERAPY-SD (Mono's DriveInfo lists each mount point and gives its
# path as the volume label, so the program finds the mount as its card) and lets the device
# stand-in write its files into DEVDATA (SdCardMaker.exe, see README.md).
#
# Usage (as root):
#   make-card.sh [--dir DIR] [--label THERAPY-SD|DATABOX] [--patient SPEC]... [--apc] [--corrupt]
#     SPEC = DEVICE_FOLDER[,first=F][,last=L][,id=I][,params=SIZE][,KEY=VALUE]..., DEVICE_FOLDER e.g.
#            vett2 (a folder under ../device/devices) or a path; KEY=VALUE overrides a device.ini
#            setting (serial=S, software=2.140); no --patient: an empty card (DEVDATA only)
#     --apc      an APC00001.csw for the last patient (the alerts and parameter changes of its
#                device folder's apc.txt)
#     --corrupt  a damaged DAT file as well
#   make-card.sh --add [--dir DIR] [--label L] --patient SPEC ...   more files on a mounted card
#   make-card.sh --remove [--dir DIR] [--label L]                  pull the card (unmount, delete)
# DIR (default /tmp/obdera-sdcard) must hold no digits: the program takes the digits of a file's
# whole path as its number. The mount point is DIR/LABEL; its path is printed.
# OBDERA_EXE names the program build to use (default: src/bin/Debug/ObdeRa.exe, built if missing).
set -euo pipefail

HERE="$(cd "$(dirname "${BASH_SOURCE[0]}")" && pwd)"
ROOT="$(cd "$HERE/../.." && pwd)"
DIR=/tmp/obdera-sdcard
LABEL=THERAPY-SD
MODE=make
MAKER_ARGS=()

while [ $# -gt 0 ]; do
    case "$1" in
        --dir) DIR="$2"; shift 2 ;;
        --label) LABEL="$2"; shift 2 ;;
        --patient)
            spec="$2"
            folder="${spec%%,*}"
            if [ ! -d "$folder" ] && [ -d "$ROOT/stubs/device/devices/$folder" ]; then
                spec="$ROOT/stubs/device/devices/$spec"
            fi
            MAKER_ARGS+=(--patient "$spec"); shift 2 ;;
        --apc) MAKER_ARGS+=(--apc); shift ;;
        --corrupt) MAKER_ARGS+=(--corrupt); shift ;;
        --add) MODE=add; shift ;;
        --remove) MODE=remove; shift ;;
        *) echo "unknown option $1" >&2; exit 2 ;;
    esac
done

MOUNT="$DIR/$LABEL"
IMAGE="$DIR/$LABEL.img"

if [ "$MODE" = remove ]; then
    if mountpoint -q "$MOUNT"; then umount "$MOUNT"; fi
    rmdir "$MOUNT" 2>/dev/null || true
    rm -f "$IMAGE"
    rm -rf "$DIR/$LABEL.folder"
    echo "card $MOUNT removed"
    exit 0
fi

# the maker, built against the program
EXE="${OBDERA_EXE:-$ROOT/src/bin/Debug/ObdeRa.exe}"
if [ ! -f "$EXE" ]; then
    (cd "$ROOT/src" && dotnet build -nologo -v q >/dev/null)
fi
BUILD="$DIR/build"
mkdir -p "$BUILD"
dotnet build "$HERE/SdCardMaker.vbproj" -nologo -v q -clp:NoSummary \
    -p:BaseIntermediateOutputPath="$BUILD/obj/" -p:BaseOutputPath="$BUILD/bin/" \
    -p:ObdeRaExe="$EXE" >"$BUILD/build.log" 2>&1 || { cat "$BUILD/build.log" >&2; exit 1; }

if [ "$MODE" = make ]; then
    if mountpoint -q "$MOUNT"; then umount "$MOUNT"; fi
    mkdir -p "$MOUNT"
    rm -f "$IMAGE"
    dd if=/dev/zero of="$IMAGE" bs=1M count=8 status=none
    mkfs.ext2 -q -F "$IMAGE"
    if ! mount -o loop "$IMAGE" "$MOUNT" 2>/dev/null; then
        # no loop devices: a folder bind-mounted at the mount point (DriveInfo lists it as well)
        mkdir -p "$DIR/$LABEL.folder"
        mount --bind "$DIR/$LABEL.folder" "$MOUNT"
    fi
fi
mountpoint -q "$MOUNT" || { echo "no card mounted at $MOUNT" >&2; exit 1; }
mkdir -p "$MOUNT/DEVDATA"
mono "$BUILD/bin/Debug/SdCardMaker.exe" "$MOUNT/DEVDATA" "${MAKER_ARGS[@]}"
echo "card mounted at $MOUNT"
