#!/bin/sh
# Deletes the bd* copies that play and the converters leave in the program folder.
d=$(dirname "$(printf %s "$0" | tr '\\' /)")
rm -f "$d"/bd*
