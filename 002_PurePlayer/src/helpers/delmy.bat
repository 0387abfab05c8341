#!/bin/sh
# Deletes the file given, or the files its pattern matches (stray quotes are dropped).
p=$(printf %s "$*" | tr '\\' / | tr -d '"')
IFS=''
rm -f -- $p
