#!/bin/sh
# Plays FILE to its end with the program folder's play; an .ape, which play cannot read, is first
# decoded by MAC.exe to ape.wav in the program folder. The file chk in the program folder is
# deleted first and written again only when playback ended by itself, so a player that is
# stopped leaves no chk (which ends the list's playback).
d=$(dirname "$(printf %s "$0" | tr '\\' /)")
rm -f "$d/chk"
f=$(printf %s "$1" | tr '\\' /)
case $f in *.[Aa][Pp][Ee]) "$d/MAC.exe" "$f" "$d/ape.wav" -d && f=$d/ape.wav ;; esac
"$d/play" -q "$f" && : >"$d/chk"
