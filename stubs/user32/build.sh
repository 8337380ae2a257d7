#!/bin/sh
# Builds the user32 stand-in libuser32stub.so beside this script (needs gcc and mono-devel).
# The runtime's symbols come from the mono process that loads it, so it is not linked to libmono.
cd "$(dirname "$0")" && { [ libuser32stub.so -nt user32.c ] ||
  gcc -shared -fPIC -O2 -Wall $(pkg-config --cflags mono-2) -o libuser32stub.so user32.c; }
