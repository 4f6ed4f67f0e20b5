#!/bin/sh
# Builds both programs and the stand-ins into bin/, then runs the tests under Xvfb.
# -noreset: Mono opens and closes a first X connection, and a reset then could refuse the next.
set -e
cd "$(dirname "$0")"
mkdir -p bin
gcc -shared -fPIC -o bin/libkernel32.so stubs/kernel32/kernel32.c
dotnet build VbPipes.slnx
LD_LIBRARY_PATH="$PWD/bin" timeout 900 xvfb-run -a -s "-screen 0 1280x1024x24 -noreset" dotnet test VbPipes.slnx --no-build
