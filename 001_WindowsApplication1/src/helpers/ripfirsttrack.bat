#!/bin/sh
# "ripfirsttrack.bat DRIVE": clears the program folder's temp and the marker rip, rips track 1
# of the disc in DRIVE into temp (Track01.wav) and leaves rip when it was ripped.
d=$(dirname "$(printf %s "$0" | tr '\\' /)")
rm -rf "$d/temp" "$d/rip"
mkdir "$d/temp" || exit 1
"$d/freaccmd" -e WAVE -o "$d/temp/Track01.wav" -cd "$1" -track 1 && : >"$d/rip"
