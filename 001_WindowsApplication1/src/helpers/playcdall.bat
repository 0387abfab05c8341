#!/bin/sh
# "playcdall.bat DRIVE": plays every track of the disc in DRIVE in order with playcdtrack.bat,
# until a track cannot be read or a player is stopped (no chk).
d=$(dirname "$(printf %s "$0" | tr '\\' /)")
n=1
while "$d/playcdtrack.bat" "$1" $n && [ -f "$d/chk" ]; do
  n=$((n + 1))
done
