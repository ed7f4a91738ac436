#!/usr/bin/env bash
# Start command. stubs/game/ is a plain stand-in for the game's install folder: this script builds
# the program if needed, links the stand-in files into run/ (ignored by git) under the fixed names
# that Form1.vb opens, and starts the program there with mono.
set -e
root=$(cd "$(dirname "$0")/.." && pwd)
game=$root/stubs/game/pc
exe=$root/src/bin/Debug/net48/WindowsApplication1.exe
[ -f "$exe" ] || dotnet build "$root/src"
mkdir -p "$root/run"
cd "$root/run"
ln -sfn "$game/data/maps/exported/manhat11_stream7.wpl" 'F:\Grand Theft Auto IV\Grand Theft Auto IV\pc\data\maps\exported\manhat11_stream7.wpl'
ln -sfn "$game/data/maps/props" 'f:\grand theft auto iv\grand theft auto iv\pc\data\maps\props\'
for f in "$game"/audio/Config/*; do
  ln -sfn "$f" "F:\\Grand Theft Auto IV\\Grand Theft Auto IV\\pc\\audio\\Config\\${f##*/}"
done
exec mono "$exe"
