#!/bin/bash
# Starts K-MX Sync on this machine with the stand-ins in stubs/: builds when needed, puts the
# PotreeConverter and ffmpeg stand-ins where getAppPath() looks, points ComSpec at stubs/cmd,
# starts the store and portal stand-in and points "serverurl" at it. Arguments go on to the
# program (/alpha opens the task window).
set -e
sStubs=$(cd "$(dirname "$0")" && pwd)
sRoot=$(dirname "$sStubs")
sApp="$sRoot/telveLio/src/bin/Debug/net48"
sStore="$sStubs/KStoreStub/bin/Debug/net48/KStoreStub.exe"
[ -f "$sApp/telveLio.exe" ] || dotnet build "$sRoot/telveLio/src" -v q
[ -f "$sStore" ] || dotnet build "$sStubs/KStoreStub" -v q
cp -r "$sStubs/PotreeConverter" "$sStubs/ffmpeg" "$sApp/"
export ComSpec="$sStubs/cmd" MONO_IOMAP=all
iPort=${KSTORE_PORT:-18080}
sStoreFolder=${KSTORE_FOLDER:-/tmp/kstore}
mono "$sStore" "$iPort" "$sStoreFolder" &
iStorePid=$!
trap 'kill $iStorePid 2>/dev/null' EXIT
# The settings file is "key=value" lines in Documents/Daldarix (HOME under Mono).
sSettings="$HOME/Daldarix/settings.txt"
mkdir -p "$HOME/Daldarix" && touch "$sSettings"
sed -i '/^serverurl=/d' "$sSettings" && echo "serverurl=http://127.0.0.1:$iPort" >> "$sSettings"
mono "$sApp/telveLio.exe" "$@"
