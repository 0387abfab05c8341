#!/bin/sh
# "playcdtrack.bat DRIVE TRACK": like pureplayer.bat for track TRACK of the disc in DRIVE, which
# freaccmd rips to cdtrack.wav in the program folder; chk is left when the track ended by itself.
d=$(dirname "$(printf %s "$0" | tr '\\' /)")
rm -f "$d/chk"
"$d/freaccmd" -e WAVE -o "$d/cdtrack.wav" -cd "$1" -track "$2" &&
  "$d/play" -q "$d/cdtrack.wav" && : >"$d/chk"
rm -f "$d/cdtrack.wav"
