#!/usr/bin/env bash
# Installs what the build and the runs need (Debian's mono-complete, xvfb, the ISO-8859-1 locale),
# then builds the program, the stand-ins under stubs/ and the tests.
set -euo pipefail
cd "$(dirname "$0")"
if ! command -v mono >/dev/null || ! command -v xvfb-run >/dev/null || [ ! -f /usr/share/i18n/locales/en_US ]; then
  apt-get update
  DEBIAN_FRONTEND=noninteractive apt-get install -y mono-complete xvfb xauth locales
fi
# Mono takes the single-byte Windows-1252 code page for Encoding.Default and Chr under this locale.
locale -a | grep -qi '^en_US\.iso88591$' || localedef -i en_US -f ISO-8859-1 en_US.ISO-8859-1
dotnet build tests/VelleRel.Tests/VelleRel.Tests.vbproj -nologo -v quiet
