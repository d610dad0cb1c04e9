#!/bin/bash
# Starts one program from its program folder under run/, as Windows would start it:
#   start.sh calmind | calmindst | littledoc
# The folder gets the built program (its data only where missing, so the data persists) and the
# host's pieces from host.sh; the program runs on the current DISPLAY.
set -e
root=$(cd "$(dirname "$0")/.." && pwd)
case $1 in
calmind|calmindst) dir=$root/run/calmind; host=calmind
    build=$root/002_calmind/src/bin/Debug/net48 ;;
littledoc) dir=$root/run/LittleDoc; host=littledoc
    build=$root/003_LittleDoc10/src/bin/Debug/net48 ;;
*) echo "usage: start.sh calmind|calmindst|littledoc" >&2; exit 2 ;;
esac
mkdir -p "$dir"
cp -rn "$build"/. "$dir"/
cp "$build"/*.exe "$build"/*.exe.config "$build"/*.dll "$dir"/
[ $host = calmind ] && cp "$root"/001_calmindst/src/bin/Debug/net48/calmindst.exe "$dir"/
bash "$root/stubs/host.sh" $host "$dir"
export MONO_IOMAP=all ALSA_CONFIG_PATH=$root/stubs/asound.conf
cd "$dir"
case $1 in
calmind) exec ./calmind calmind.exe ;;
calmindst) exec mono calmindst.exe ;;
littledoc) exec mono LittleDoc10.exe ;;
esac
