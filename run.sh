#!/bin/sh
# Starts TRENDset under Mono, as its users start it:
#  1. builds src/ObdeRa.vbproj (dotnet build) when src/bin/Debug/ObdeRa.exe is missing or older
#     than a source file,
#  2. installs the language files and manuals (src/Setup/install.sh, to /usr/share/TRENDset),
#  3. runs the program with MONO_IOMAP=all on $DISPLAY, or on a private Xvfb display when no
#     DISPLAY is set (the display is ended with the program).
# Arguments are passed on to the program.
set -e
here=$(cd "$(dirname "$0")" && pwd)
exe="$here/src/bin/Debug/ObdeRa.exe"

if [ ! -f "$exe" ] || [ -n "$(find "$here/src" "$here/stubs" -newer "$exe" -type f \
        \( -name '*.vb' -o -name '*.resx' -o -name '*.vbproj' -o -name '*.ico' -o -path '*/Setup/*' \) \
        -not -path '*/bin/*' -not -path '*/obj/*' -print | head -n 1)" ]; then
    (cd "$here/src" && dotnet build -nologo -v quiet)
fi

sh "$here/src/Setup/install.sh"

export MONO_IOMAP=all
if [ -z "$DISPLAY" ]; then
    n=90
    while [ -e "/tmp/.X11-unix/X$n" ] || [ -e "/tmp/.X$n-lock" ]; do
        n=$((n + 1))
    done
    Xvfb ":$n" -screen 0 1280x1024x24 -nolisten tcp >/dev/null 2>&1 &
    xvfb=$!
    trap 'kill "$xvfb" 2>/dev/null' EXIT
    export DISPLAY=":$n"
    sleep 1
    echo "no DISPLAY set: running on private Xvfb display $DISPLAY"
    set +e
    mono "$exe" "$@" &
    prog=$!
    # stopping the script stops the program, then the display
    trap 'kill "$prog" 2>/dev/null' INT TERM
    wait "$prog"
    status=$?
    wait "$prog" 2>/dev/null
    exit $status
else
    exec mono "$exe" "$@"
fi
