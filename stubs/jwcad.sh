#!/usr/bin/env bash
# Stand-in for Jw_cad's external transform, which cannot run here: leaves JWC_TEMP.TXT (a sample of
# what Jw_cad writes) in FOLDER, starts the program there, waits for it to end, and prints the
# JWC_TEMP.TXT it left for Jw_cad to read back.
# Usage: bash stubs/jwcad.sh FOLDER   (after the build; WORD_DOCUMENT defaults to stubs/sample.docx)
set -e
stubs=$(cd "$(dirname "$0")" && pwd)
folder=${1:?usage: jwcad.sh FOLDER}
mkdir -p "$folder"
cp "$stubs/JWC_TEMP.TXT" "$folder/"
export WORD_DOCUMENT=${WORD_DOCUMENT:-$stubs/sample.docx}
cd "$folder"
exe=$stubs/../src/bin/Debug/net48/WindowsAppJwwWordLayout.exe
if [ -n "$DISPLAY" ]; then mono "$exe"; else xvfb-run -a mono "$exe"; fi
cat JWC_TEMP.TXT
