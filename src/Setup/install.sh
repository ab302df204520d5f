#!/bin/sh
# Puts the start files of TRENDset where the program looks for them.
#  - Language files: <CommonApplicationData>/TRENDset/Languages/<Language>.Asw.Pap
#  - Manuals (menu ? > Help): <CommonApplicationData>/TRENDset/Manuals/*.pdf; the program opens the
#    one whose name holds the current language, else the English one, with the system's opener
#    (under Mono: xdg-open, and a PDF viewer registered for application/pdf).
#    (Mono: CommonApplicationData = /usr/share; give another root as $1, e.g. C:/ProgramData).
#  - TRENDset.ini and TRENDset.exe.config are copied beside the exe by the build (ObdeRa.vbproj);
#    on first start the program copies them to <Documents>/TRENDset/.
set -e
here=$(cd "$(dirname "$0")/.." && pwd)
root=${1:-/usr/share}
dest="$root/TRENDset/Languages"
mkdir -p "$dest"
for f in "$here"/Languages/*.Asw.Pap; do
    cp "$f" "$dest/"
done
echo "language files installed in $dest"
dest="$root/TRENDset/Manuals"
mkdir -p "$dest"
for f in "$here"/Manuals/*.pdf; do
    cp "$f" "$dest/"
done
echo "manuals installed in $dest"
