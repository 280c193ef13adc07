#!/bin/bash
# Starts the shortcut tool (src/_SmallBasicProgram.cs) with run/shortcut as its working folder:
# C:\... and D:\... are run/shortcut/C:/... and run/shortcut/D:/..., and the per-user AppData
# folder is run/shortcut/AppData. With --samples it first makes a fresh folder of sample shortcuts.
set -e
cd "$(dirname "$0")"
root=$PWD
work=$root/run/shortcut
menu='Microsoft/Windows/Start Menu/Programs'
exe=$root/src/shortcut/bin/Debug/net48/ShortcutTool.exe
[ -f "$exe" ] || flock /tmp/lock-shortcut dotnet build src/shortcut/ShortcutTool.csproj
if [ "$1" = --samples ]; then
  rm -rf "$work"
  # A link in the stand-in's plain format (stubs/LitDev): path, target, icon.
  link() { mkdir -p "$(dirname "$1")"; printf 'Target=%s\nArgs=\nFolder=%s\nDesc=\nIcon=%s\nHotKey=\nStyle=1\n' "$2" "${2%\\*}" "$3" > "$1"; }
  link "$work/C:/ProgramData/$menu/Editor.lnk" 'C:\Tools\editor.exe' 'C:\Tools\editor.exe,0'
  link "$work/AppData/$menu/Browser.lnk" 'C:\Tools\browser.exe' 'C:\Tools\browser.exe,0'
  link "$work/AppData/$menu/Games/Chess.lnk" 'C:\Games\chess.exe' ''
  mkdir -p "$work/D:/materialos/icons"
  : > "$work/D:/materialos/icons/editor.ico"
  : > "$work/D:/materialos/icons/chess.ico"
fi
mkdir -p "$work/C:/ProgramData/$menu" "$work/AppData/$menu" "$work/D:/materialos/icons" "$work/D:/materialos/new_shortcuts"
cd "$work"
export MONO_IOMAP=all XDG_CONFIG_HOME=$work/AppData
if [ -n "$DISPLAY" ]; then exec mono "$exe"; else exec xvfb-run -a mono "$exe"; fi
