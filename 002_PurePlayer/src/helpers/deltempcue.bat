#!/bin/sh
# Removes what the program folder's tempcue holds (also run as inittempcue.bat).
d=$(dirname "$(printf %s "$0" | tr '\\' /)")
rm -rf "$d"/tempcue/*
