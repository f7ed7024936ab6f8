#!/usr/bin/env bash
# Stand-in for the mail client's own installation (the client is a host program this machine
# lacks). It puts the stand-in TuruKame.exe into <base>/Program, makes the home directory
# <base>/Home with one account folder "acc1" (account.bin and the 受信 folder), and writes the
# HKCU values the client's setup writes (Software\Evdeza\TuruKame\Config: TuruKameDir, HomeDir,
# DefaultUser) into Mono's registry under $HOME/.mono/registry.
# Usage: stubs/turukame/setup.sh [base folder, default $HOME/TuruKame]
set -e
here=$(cd "$(dirname "$0")" && pwd)
base=${1:-$HOME/TuruKame}
exe=$here/bin/Debug/net48/TuruKame.exe
[ -f "$exe" ] || { echo "build first: dotnet build 002_HmReminder/src/HmReminder.vbproj" >&2; exit 1; }
mkdir -p "$base/Program" "$base/Home/acc1/受信"
cp "$exe" "$base/Program/TuruKame.exe"
printf 'Name=acc1\r\nMailAddress=acc1@example.com\r\n' > "$base/Home/acc1/account.bin"
# The client's address book in HomeDir: "name,address" lines, Shift-JIS, CRLF.
printf '山田 太郎,yamada@example.com\r\n佐藤 花子,sato@example.com\r\n経理部,keiri@example.com\r\n' | iconv -f UTF-8 -t SHIFT_JIS > "$base/Home/AdrBook.txt"
config=$HOME/.mono/registry/CurrentUser/software/evdeza/turukame/config
mkdir -p "$config"
cat > "$config/values.xml" <<XML
<values>
<value name="TuruKameDir" type="string">$base/Program</value>
<value name="HomeDir" type="string">$base/Home</value>
<value name="DefaultUser" type="string">acc1</value>
</values>
XML
echo "mail client stand-in set up in $base"
