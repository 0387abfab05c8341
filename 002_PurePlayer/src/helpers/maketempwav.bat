#!/bin/sh
# Creates the program folder's tempwav, where the converters write.
d=$(dirname "$(printf %s "$0" | tr '\\' /)")
mkdir -p "$d/tempwav"
