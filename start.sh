#!/usr/bin/env bash
# Builds, starts the attachment service's stand-in and waits until it listens, then starts
# VelleRel with the argument given; the stand-in stops when VelleRel exits.
# Usage: bash start.sh 1.2.123456.010.24.Purchasing
set -euo pipefail
cd "$(dirname "$0")"
bash setup.sh
export MONO_IOMAP=all LC_ALL=en_US.ISO-8859-1
log=$(mktemp)
(cd stubs/AttachService/bin/Debug/net48 && exec mono AttachService.exe) >"$log" 2>&1 &
standin=$!
trap 'kill $standin 2>/dev/null; rm -f "$log"' EXIT
until grep -q listening "$log"; do
  kill -0 $standin 2>/dev/null || { cat "$log"; exit 1; }
  sleep 0.2
done
if [ -n "${DISPLAY:-}" ]; then
  mono src/bin/Debug/net48/VelleRel.exe "$@"
else
  xvfb-run -a mono src/bin/Debug/net48/VelleRel.exe "$@"
fi
