#!/usr/bin/env bash
# Installs what is missing (Debian packages), builds both programs and runs every test project.
# Prints "N passed, N failed" at the end; exits non-zero when a build or a test fails.
set -u
cd "$(dirname "$0")"

packages="mono-runtime libmono-system-windows-forms4.0-cil libmono-i18n-cjk4.0-cil libmono-system-web4.0-cil
  libmono-system-security4.0-cil libmono-system-runtime-serialization4.0-cil libmono-system-xml-linq4.0-cil
  xvfb xauth fonts-ipafont-gothic imagemagick trayer gcc x11-utils xdotool"
missing=$(for p in $packages; do dpkg -s "$p" >/dev/null 2>&1 || echo "$p"; done)
if [ -n "$missing" ]; then
  apt-get update -qq && DEBIAN_FRONTEND=noninteractive apt-get install -y -qq $missing >/dev/null || exit 1
fi

status=0
passed=0
failed=0
dotnet build 001_TorteZa/src/TorteZa.vbproj -nologo -v q || status=1
[ -f 002_HmReminder/src/HmReminder.vbproj ] && { dotnet build 002_HmReminder/src/HmReminder.vbproj -nologo -v q || status=1; }
for project in tests/*/*.vbproj; do
  if ! dotnet build "$project" -nologo -v q; then status=1; failed=$((failed + 1)); continue; fi
  # Each run gets a fresh home and registry: HKCU lives under $HOME, HKLM under MONO_REGISTRY_PATH;
  # the Win32 stand-in is mapped there for every program, as the README's start does.
  home=$(mktemp -d)
  log=$(mktemp)
  HOME=$home stubs/win32/setup.sh >/dev/null
  HOME=$home MONO_REGISTRY_PATH=$home/registry MONO_IOMAP=all xvfb-run -a \
    dotnet test "$project" --no-build -nologo 2>&1 | tee "$log"
  [ "${PIPESTATUS[0]}" -eq 0 ] || status=1
  summary=$(grep -E "^(Passed|Failed)!" "$log" | tail -1)
  p=$(echo "$summary" | sed -nE 's/.*Passed: +([0-9]+).*/\1/p')
  f=$(echo "$summary" | sed -nE 's/.*Failed: +([0-9]+),.*/\1/p')
  if [ -z "$summary" ]; then status=1; failed=$((failed + 1)); fi
  passed=$((passed + ${p:-0}))
  failed=$((failed + ${f:-0}))
  rm -rf "$home" "$log"
done
echo "$passed passed, $failed failed"
exit $status
