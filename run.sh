#!/bin/bash
# Builds PXFLoader, the controller stand-in (stubs/) and the tests.
#   bash run.sh test    runs the tests under Xvfb
#   bash run.sh start   starts the controller stand-in on /dev/ttyUSB0 and the program on it
set -e
cd "$(dirname "$0")"
root=$PWD
dotnet build tests/PXFLoader.Tests/PXFLoader.Tests.vbproj -nologo -v q
dotnet build stubs/ControllerStub/ControllerStub.vbproj -nologo -v q -o stubs/bin
gcc -shared -fPIC -o stubs/ptyfix.so stubs/ptyfix.c -ldl
# Mono lists another process under its runtime's file name: the program runs from a copy of the
# runtime named after it, so that its check for a second copy can see the first. A copy that is
# already the runtime stays, so that a copy still running keeps its name.
runtime=$(readlink -f "$(command -v mono)")
for d in src/bin/Debug/net48 tests/PXFLoader.Tests/bin/Debug/net48; do
    cmp -s "$runtime" $d/PXFLoader || cp -f "$runtime" $d/PXFLoader
done
# Printing goes to CUPS's PDF printer (PDF files in ~/PDF), the default printer here.
pgrep -x cupsd >/dev/null || cupsd
for i in $(seq 20); do lpstat -r >/dev/null 2>&1 && break; sleep 0.5; done
lpstat -p PDF >/dev/null 2>&1 || lpadmin -p PDF -E -v cups-pdf:/ -m lsb/usr/cups-pdf/CUPS-PDF_opt.ppd 2>/dev/null
lpadmin -d PDF
export MONO_IOMAP=all LD_PRELOAD=$root/stubs/ptyfix.so
case "$1" in
test)
    runner=~/.nuget/packages/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe
    # The tests' settings and logs stay out of the user's.
    export HOME=$(mktemp -d)
    cd tests/PXFLoader.Tests/bin/Debug/net48
    rm -f PXFLoader.log
    xvfb-run -a -s "-screen 0 1280x1024x24" mono $runner \
        PXFLoader.Tests.dll -noshadow -noappdomain -parallel none | tee "$root/tests/last-run.txt"
    status=${PIPESTATUS[0]}
    grep -o "Total: [0-9]*, Errors: [0-9]*, Failed: [0-9]*" "$root/tests/last-run.txt" |
        awk -F'[:,] *' '{print $2 - $4 - $6 " passed, " $4 + $6 " failed"}'
    exit $status ;;
start)
    # A stand-in starts only where nothing serves /dev/ttyUSB0 yet (a first start's, or a device).
    if [ ! -e /dev/ttyUSB0 ]; then
        mono stubs/bin/ControllerStub.exe --link /dev/ttyUSB0 --stations 1,2 &
        stub=$!
        trap 'kill $stub' EXIT
    fi
    cd src/bin/Debug/net48
    if [ -n "$DISPLAY" ]; then ./PXFLoader PXFLoader.exe; else xvfb-run -a -s "-screen 0 1280x1024x24" ./PXFLoader PXFLoader.exe; fi ;;
*)
    echo "usage: bash run.sh test|start" >&2; exit 2 ;;
esac
