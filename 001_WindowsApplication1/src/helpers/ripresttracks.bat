#!/bin/sh
# "ripresttracks.bat DRIVE": rips tracks 2, 3, ... of the disc in DRIVE into the program
# folder's temp (Track02.wav, ...) until a track cannot be read. Each track is written beside
# temp and then moved in whole, so temp only ever holds finished tracks.
d=$(dirname "$(printf %s "$0" | tr '\\' /)")
n=2
while t=$(printf Track%02d.wav $n) &&
  "$d/freaccmd" -e WAVE -o "$d/$t" -cd "$1" -track $n 2>/dev/null; do
  mv "$d/$t" "$d/temp/$t" || exit 1
  n=$((n + 1))
done
rm -f "$d/$t"
