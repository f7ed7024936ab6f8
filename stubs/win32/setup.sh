#!/usr/bin/env bash
# Stand-in for the Windows system DLLs being reachable from every program, wherever its exe
# lies, as they are on Windows: builds the Win32 stand-in (win32stub.c) into $HOME/.mono and
# maps user32, kernel32 and shell32 to it in $HOME/.mono/config, which Mono reads for every
# program. So a copy of TorteZa.exe with no config beside it (the one an install puts into the
# install folder, the temp copy an uninstall runs) reaches it too.
# Usage: stubs/win32/setup.sh
set -e
here=$(cd "$(dirname "$0")" && pwd)
lib=$HOME/.mono/libwin32stub.so
config=$HOME/.mono/config
mkdir -p "$HOME/.mono"
gcc -shared -fPIC -o "$lib" "$here/win32stub.c"
# The same <dllmap> lines as beside each exe (App.config), with the library's absolute path.
maps=$(grep '<dllmap' "$here/App.config" | sed "s|\"libwin32stub.so\"|\"$lib\"|")
[ -f "$config" ] || printf '<configuration>\n</configuration>\n' > "$config"
if ! grep -q "$lib" "$config"; then
  { grep -v '</configuration>' "$config"; echo "$maps"; echo '</configuration>'; } > "$config.new"
  mv "$config.new" "$config"
fi
echo "Win32 stand-in mapped for every program in $config"
