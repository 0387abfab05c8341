#!/bin/sh
# Removes what the program folder's tempwav holds (also run as inittempwav.bat).
d=$(dirname "$(printf %s "$0" | tr '\\' /)")
rm -rf "$d"/tempwav/*
