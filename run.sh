#!/usr/bin/env bash
# bash run.sh test             builds everything and runs all the tests
# bash run.sh start [options]  starts the balance stand-in with these options, then the program on it
set -e
cd "$(dirname "$0")"
dotnet build tests/Tests.vbproj -nologo -v q
# Mono sets DTR/RTS on every port it opens, which a pseudo-terminal has not: a copy of its
# config sends that call (set_signal) to getpid instead.
mkdir -p obj
sed 's|^\(\s*\)\(<dllmap dll="MonoPosixHelper" target=\)|\1<dllmap dll="MonoPosixHelper"><dllentry dll="libc.so.6" name="set_signal" target="getpid"/></dllmap>\n\1\2|' \
    /etc/mono/config > obj/mono-config
export MONO_CONFIG=$PWD/obj/mono-config
case "$1" in
test)
    # The program's saved settings go to a folder of the run's own.
    export XDG_CONFIG_HOME=$PWD/obj/config XDG_DATA_HOME=$PWD/obj/data
    status=0
    xvfb-run -a mono "${NUGET_PACKAGES:-$HOME/.nuget/packages}/nunit.consolerunner/3.22.0/tools/nunit3-console.exe" \
        tests/bin/Debug/net48/Tests.dll --inprocess --work="$PWD/obj" || status=$?
    grep -o '<test-run [^>]*' obj/TestResult.xml | sed 's/.* passed="\([0-9]*\)" failed="\([0-9]*\)".*/\1 passed, \2 failed/'
    exit $status ;;
start)
    shift
    cd src/bin/Debug/net48
    mono ../../../../stubs/Balance/bin/Debug/net48/Balance.exe "$@" &
    trap 'kill $!' EXIT
    sleep 1
    mono WindowsApplication1.exe ;;
*)
    echo "usage: bash run.sh test | start [balance options]"; exit 2 ;;
esac
