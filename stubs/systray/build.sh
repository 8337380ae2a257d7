#!/bin/sh
# Builds the system tray stand-in (stubs/systray/systray) beside this script (needs gcc and libx11-dev).
cd "$(dirname "$0")" && { [ systray -nt systray.c ] || gcc -O2 -Wall -o systray systray.c -lX11; }
