#!/usr/bin/env bash
# Starts Data Loader, built by build.sh, with a fresh copy of the sample instrument plugged in.
set -euo pipefail
cd "$(dirname "$0")"
export IUSB_DEVICE=$(mktemp -d)
cp -r stubs/instrument/. "$IUSB_DEVICE"
cd src/bin/Debug/net48
MONO_IOMAP=all exec mono DataLoader.exe
