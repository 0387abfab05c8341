#!/bin/sh
# "ripallcd.bat DRIVE": clears the program folder's temp and the marker rip, rips every track of
# the disc in DRIVE into temp (Track01.wav, ...) and leaves rip when ripping went ahead.
d=$(dirname "$(printf %s "$0" | tr '\\' /)")
"$d/ripfirsttrack.bat" "$1" && "$d/ripresttracks.bat" "$1"
