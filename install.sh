#!/usr/bin/env bash
# Installs what SK5004 needs on a clean Debian machine (Mono, Xvfb, a Japanese font and locale,
# PostgreSQL, CUPS with cups-pdf), then builds the program and its tests.
set -e
cd "$(dirname "$0")"
need=""
for p in mono-complete xvfb xauth imagemagick xdotool fonts-ipafont-gothic locales postgresql cups printer-driver-cups-pdf; do
  dpkg -s "$p" >/dev/null 2>&1 || need="$need $p"
done
if [ -n "$need" ]; then
  apt-get update -qq
  DEBIAN_FRONTEND=noninteractive apt-get install -y -qq $need >/dev/null
fi
if ! locale -a | grep -qi '^ja_JP.utf8$'; then
  sed -i 's/^# *ja_JP.UTF-8/ja_JP.UTF-8/' /etc/locale.gen
  grep -q '^ja_JP.UTF-8' /etc/locale.gen || echo 'ja_JP.UTF-8 UTF-8' >> /etc/locale.gen
  locale-gen >/dev/null
fi
dotnet build tests/SK5004.Tests.vbproj -nologo -v q
