#!/bin/sh
# STAND-IN for NUTRI's update site: this folder, with Versione.txt (the version on offer, newer than the
# built NUTRI's 1.0.0.0) and BlackList.txt (serials refused updates). Packs the built NUTRI (bin/: its exe,
# config, vari/ and tools/) with an empty template NUTRI.accdb made from the schema into NUTRI.zip here, then
# serves the folder on http://127.0.0.1:8080 with python3's http.server. Run the build first.
set -e
SITO=$(cd "$(dirname "$0")" && pwd)
RADICE=$(cd "$SITO/../.." && pwd)
PACCO=$(mktemp -d)
cp "$RADICE/bin/NUTRI.exe" "$RADICE/bin/NUTRI.exe.config" "$RADICE/bin/NUTRI.pdb" "$PACCO/"
cp -r "$RADICE/bin/vari" "$RADICE/bin/tools" "$PACCO/"
sqlite3 "$PACCO/NUTRI.accdb" < "$RADICE/NUTRI/src/dati/NUTRI.sql"
rm -f "$SITO/NUTRI.zip"
(cd "$PACCO" && python3 -m zipfile -c "$SITO/NUTRI.zip" *)
rm -rf "$PACCO"
exec python3 -m http.server 8080 --bind 127.0.0.1 --directory "$SITO"
