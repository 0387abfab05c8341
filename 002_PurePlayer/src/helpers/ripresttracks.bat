#!/bin/sh
# "ripresttracks.bat DRIVE": rips tracks 2, 3, ... of the disc in DRIVE into the program folder's
# temp, one after another, until a track is missing (or a rip is stopped).
d=$(dirname "$(printf %s "$0" | tr '\\' /)")
n=2
while "$d/freaccmd" -e WAVE -o "$d/temp/Track$(printf %02d $n).wav" -cd "$1" -track $n 2>/dev/null; do
  n=$((n + 1))
done
