#!/bin/sh
# Puts the start files of TRENDset where the program looks for them.
#  - Language files: <CommonApplicationData>/TRENDset/Languages/<Language>.Asw.Pap
#    (Mono: CommonApplicationData = /usr/share; give another root as $1, e.g. C:/ProgramData).
#    The program lists *.Asw.Pap and opens *.Asw.pap; Linux names are case-sensitive, so both
#    spellings are provided (the second as a link).
#  - TRENDset.ini and TRENDset.exe.config are copied beside the exe by the build (ObdeRa.vbproj);
#    on first start the program copies them to <Documents>/TRENDset/.
set -e
here=$(cd "$(dirname "$0")/.." && pwd)
root=${1:-/usr/share}
dest="$root/TRENDset/Languages"
mkdir -p "$dest"
for f in "$here"/Languages/*.Asw.Pap; do
    name=$(basename "$f" .Asw.Pap)
    cp "$f" "$dest/$name.Asw.Pap"
    ln -sf "$name.Asw.Pap" "$dest/$name.Asw.pap"
done
echo "language files installed in $dest"
