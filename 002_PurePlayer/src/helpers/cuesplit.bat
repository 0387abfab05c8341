#!/bin/sh
# Splits tempcue/tmp.wav at the cue sheet tempcue/tmp.cue into one WAV a track in tempcue, named
# after the track's number and TITLE ("01 Title.wav", ...) so that sorted order is track order.
d=$(dirname "$(printf %s "$0" | tr '\\' /)")
cd "$d/tempcue" && exec "$d/shntool" split -q -O always -f tmp.cue -t "%n %t" -o wav -d "$d/tempcue" tmp.wav
