#!/usr/bin/env bash
# Starts the order server as its users run it, with the stand-ins of stubs/: the sample database
# (loaded afresh), the point-of-sale program's notification socket on 127.0.0.1:3334, and Notepad.
# Works in run/ (ignored by git): C:\PosWin\raldavo\comandas is run/C:/PosWin/raldavo/comandas there.
set -euo pipefail
cd "$(dirname "$0")"
bash stubs/db/start-db.sh
for p in src/raldavocomandas.vbproj stubs/PosWinSocket stubs/notepad; do dotnet build -v q -nologo "$p" >/dev/null; done
chmod +x stubs/notepad/bin/Debug/net48/notepad.exe    # Mono starts an executable assembly found on PATH
mkdir -p run/poswin "run/C:/PosWin/raldavo/comandas"
[ -f run/poswin/POSWIN.INI ] || cp stubs/poswin/POSWIN.INI run/poswin/
ini="run/C:/PosWin/raldavo/comandas/ServerComandas.ini"
[ -f "$ini" ] || printf '[Configuracion]\nPath=%s\nPoswinIP=127.0.0.1\nPoswinPort=3334\n' "$PWD/run/poswin" > "$ini"
if ! pgrep -f PosWinSocket.exe >/dev/null; then
  mono stubs/PosWinSocket/bin/Debug/net48/PosWinSocket.exe 3334 &
fi
cd run
export MONO_IOMAP=all LANG=es_ES.UTF-8 PATH="$PWD/../stubs/notepad/bin/Debug/net48:$PATH"
exec mono ../src/bin/Debug/net48/raldavocomandas.exe
