#!/bin/sh
# Creates the program folder's tempcue, where Split cue writes.
d=$(dirname "$(printf %s "$0" | tr '\\' /)")
mkdir -p "$d/tempcue"
