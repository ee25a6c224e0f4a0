#!/bin/sh
# Builds the stand-in of the Windows DLLs into stubs/, under each name Mono looks for.
cd "$(dirname "$0")" && for dll in uxtheme user32 shell32; do gcc -shared -fPIC -o lib$dll.so winshell.c || exit 1; done
