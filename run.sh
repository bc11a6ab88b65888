#!/bin/sh
# Starts the built program as a user would. c:\jww is /jww: a link c: -> / in the working folder
# with MONO_IOMAP=all. The Jw_cad and sound stand-ins come from stubs/. A copy of the runtime named
# after the program lets Form1_Load see a second copy.
set -e
root=$(cd "$(dirname "$0")" && pwd)
bin=$root/src/bin/Debug/net48
mkdir -p /jww
cp "$root/stubs/jw_win.exe" /jww/
ln -sfn / "$bin/c:"
test -e "$bin/csvreadwrite" || cp "$(readlink -f "$(command -v mono)")" "$bin/csvreadwrite"
cd "$bin"
MONO_IOMAP=all ALSA_CONFIG_PATH=$root/stubs/asound.conf exec ./csvreadwrite csvreadwrite.exe
