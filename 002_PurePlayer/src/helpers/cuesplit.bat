#!/bin/sh
# Splits tempcue/tmp.wav at the cue sheet tempcue/tmp.cue into one WAV a track in tempcue,
# named split-track01.wav, split-track02.wav, ... so that sorted order is track order.
d=$(dirname "$(printf %s "$0" | tr '\\' /)")
cd "$d/tempcue" && exec "$d/shntool" split -q -O always -f tmp.cue -o wav -d "$d/tempcue" tmp.wav
