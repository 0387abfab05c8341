#!/bin/sh
# Removes what the program folder's tempwav holds.
d=$(dirname "$(printf %s "$0" | tr '\\' /)")
rm -rf "$d"/tempwav/*
