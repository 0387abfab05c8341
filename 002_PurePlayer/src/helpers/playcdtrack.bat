#!/bin/sh
# "playcdtrack.bat DRIVE TRACK WASAPI": rips track TRACK of the disc in DRIVE with freaccmd into
# the program folder's temp, then plays it with pureplayer.bat.
d=$(dirname "$(printf %s "$0" | tr '\\' /)")
w=$d/temp/Track$(printf %02d "$2").wav
mkdir -p "$d/temp" && "$d/freaccmd" -e WAVE -o "$w" -cd "$1" -track "$2" &&
  "$d/pureplayer.bat" "$w" "$3"
