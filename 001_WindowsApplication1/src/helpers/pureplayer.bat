#!/bin/sh
# Plays FILE to its end with the program folder's play. The file chk in the program folder is
# deleted first and written again only when playback ended by itself, so a player that is
# stopped leaves no chk (which ends the list's playback).
d=$(dirname "$(printf %s "$0" | tr '\\' /)")
rm -f "$d/chk"
"$d/play" -q "$(printf %s "$1" | tr '\\' /)" && : >"$d/chk"
