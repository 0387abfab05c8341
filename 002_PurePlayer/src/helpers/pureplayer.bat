#!/bin/sh
# "pureplayer.bat FILE WASAPI": plays FILE to its end with the program folder's players: flacplay
# for FLAC (flacplay_wasapi when WASAPI is 1), play for the rest. What play cannot read (.ape,
# .mpc, .wma, .aac, .m4a) is first decoded to a WAV of the same name in the folder's temp.
d=$(dirname "$(printf %s "$0" | tr '\\' /)")
f=$(printf %s "$1" | tr '\\' /)
w=$d/temp/$(basename "${f%.*}").wav
case $f in
  *.[Ff][Ll][Aa][Cc]) p=flacplay; [ "$2" = 1 ] && p=flacplay_wasapi; "$d/$p" "$f"; exit ;;
  *.[Aa][Pp][Ee]) mkdir -p "$d/temp" && "$d/MAC.exe" "$f" "$w" -d ;;
  *.[Mm][Pp][Cc]) mkdir -p "$d/temp" && "$d/mppdec.exe" --silent "$f" "$w" ;;
  *.[Ww][Mm][Aa]|*.[Aa][Aa][Cc]|*.[Mm]4[Aa]) mkdir -p "$d/temp" && "$d/ffmpeg.exe" -loglevel error -i "$f" -y "$w" ;;
  *) w=$f ;;
esac && "$d/play" -q "$w"
