#!/bin/bash
# Builds the three programs and their tests, then runs every test under Xvfb with the host's
# stand-ins (MONO_IOMAP for Windows paths, stubs/asound.conf for the sound card).
set -e -o pipefail
cd "$(dirname "$0")"
for p in 001_calmindst/src/calmindst.csproj 002_calmind/src/calmind.vbproj 003_LittleDoc10/src/LittleDoc10.vbproj \
         001_calmindst/tests/calmindst.Tests.csproj 002_calmind/tests/calmind.Tests.vbproj 003_LittleDoc10/tests/LittleDoc10.Tests.vbproj; do
    [ -f "$p" ] || continue
    dotnet build -nologo -v q "$p" > /tmp/build.log || { grep -E "error" /tmp/build.log | sort -u; exit 1; }
done
runner=$(dotnet nuget locals global-packages --list | sed 's/^[^:]*: *//')/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe
export MONO_IOMAP=all ALSA_CONFIG_PATH=$PWD/stubs/asound.conf
tests=$(echo 0*/tests/bin/Debug/net48/*.Tests.dll)
[ $# -gt 0 ] && tests="$*"
xvfb-run -a -s "-screen 0 1024x768x24" bash -c "for t in $tests; do mono --debug '$runner' \$t -noappdomain -parallel none || fail=1; done; exit \${fail:-0}" 2>&1 | tee /tmp/test-output.txt || status=$?
awk '/Total: /{gsub(",", ""); for (i = 1; i < NF; i++) { if ($i == "Total:") t += $(i+1); if ($i == "Failed:" || $i == "Errors:") f += $(i+1) }}
     END {print "tests: " t - f " passed, " f " failed"}' /tmp/test-output.txt
exit ${status:-0}
