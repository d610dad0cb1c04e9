#!/bin/bash
# Stand-in for the Windows host: prepares a program folder so that the program's own Windows
# paths and pieces work under Mono here.
#   host.sh calmind DIR     the Startup folder DIR/Startup named by the registry value
#                           Shell Folders\Startup, the shortcuts calmind.lnk and calmindst.lnk,
#                           the queue files' other spellings (Windows names ignore case), the
#                           Desktop folder where the file dialog opens, and the process
#                           table: calmind.exe runs on the Mono runtime under the name calmind,
#                           so Process.GetProcessesByName("calmind") counts its copies.
#   host.sh littledoc DIR   the other spellings of identity, COMMANDFILE and PERM.BAL, drive C:
#                           for the trial files, the names Image.FromFile opens for the logo
#                           frames, and the browser (IExplore.exe).
# Run the programs with MONO_IOMAP=all and ALSA_CONFIG_PATH=stubs/asound.conf (the sound card).
set -e
stubs=$(cd "$(dirname "$0")" && pwd)
dir=$(cd "$2" && pwd)
cd "$dir"
case $1 in
calmind)
    mkdir -p Startup "$HOME/Desktop"
    csharp -e "Microsoft.Win32.Registry.CurrentUser.CreateSubKey(@\"Software\\Microsoft\\Windows\\CurrentVersion\\Explorer\\Shell Folders\").SetValue(\"Startup\", @\"$dir/Startup\");"
    for f in calmind.lnk calmindst.lnk; do
        sed "s|PROGRAM_FOLDER|$dir|g" "$stubs/$f" > "$f" && chmod +x "$f"
    done
    for f in "Audio que.txt" "audio Que.txt" "Audio Que.txt"; do ln -sfn "audio que.txt" "$f"; done
    ln -sfn audio.txt Audio.txt
    runtime=$(readlink -f "$(command -v mono)")
    ln -f "$runtime" calmind 2>/dev/null || cp "$runtime" calmind
    ;;
littledoc)
    ln -sfn identity Identity
    ln -sfn commandfile identity/COMMANDFILE
    for cat in identity/*/; do
        [ -e "$cat/perm.bal" ] && [ ! -e "$cat/PERM.BAL" ] && ln -s perm.bal "$cat/PERM.BAL"
    done
    mkdir -p "C:/Program Files/WS"
    ln -sfn LDtck2 "C:/Program Files/WS/LDTck2"
    [ -e "C:/Program Files/WS/LDtck" ] && ln -sfn "C:/Program Files/WS/LDtck" 'C:\Program files\WS\LDtck'
    for f in identity/animate/*; do
        ln -sfn "$dir/$f" "../$(basename "$dir")\\${f//\//\\}"
    done
    mkdir -p "/Program Files/Internet Explorer"
    ln -sfn "$stubs/IExplore.exe" "/Program Files/Internet Explorer/IExplore.exe"
    ;;
esac
