#!/bin/sh
# "ripfirsttrack.bat DRIVE": empties the program folder's temp, removes the marker rip, rips track 1
# of the disc in DRIVE into temp and, when that went ahead, leaves the marker file rip.
d=$(dirname "$(printf %s "$0" | tr '\\' /)")
rm -rf "$d/temp" "$d/rip"
mkdir "$d/temp" && "$d/freaccmd" -e WAVE -o "$d/temp/Track01.wav" -cd "$1" -track 1 && : >"$d/rip"
