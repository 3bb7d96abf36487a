#!/usr/bin/env bash
# Builds MT2125 into out/ and starts it there with the stand-ins' initial settings and sample
# database (both made on the first start only). Arguments go to the program.
set -euo pipefail
cd "$(dirname "$0")/.."
dotnet build src/MT2125.vbproj -nologo -v q -o out
mkdir -p out/INI
[ -f out/INI/初期設定.xml ] || cp stubs/INI/初期設定.xml out/INI/
[ -f out/mate.db ] || cat stubs/db/schema.sql stubs/db/sample.sql | sqlite3 out/mate.db
cd out
LANG=ja_JP.UTF-8 MONO_IOMAP=all exec mono MT2125.exe "$@"
