#!/bin/bash
# Builds the three programs and the stand-ins in stubs/, and lays out a run folder for each
# program under run/ (README.md).
#   ./build.sh                     build only
#   ./build.sh test                build, then run the tests
#   ./build.sh start 001|002|003   build, then start that program under Mono
# The tests and the programs need a DISPLAY: run it under xvfb-run -a.
set -e
cd "$(dirname "$0")"
top=$PWD out=bin/Debug/net48
mkdir -p run/lib run/001/temp run/002 run/003
gcc -Wall -shared -fPIC -o run/lib/libkernel32.so stubs/kernel32.c
gcc -Wall -shared -fPIC -o run/lib/libuser32.so stubs/user32.c -lX11
export LD_LIBRARY_PATH=$top/run/lib${LD_LIBRARY_PATH:+:$LD_LIBRARY_PATH} MONO_IOMAP=all
# Windows always has the Run key (a 64-bit one also its 32-bit view); Mono's registry starts
# without them.
for k in software/wow6432node software; do
    mkdir -p /etc/mono/registry/LocalMachine/$k/microsoft/windows/currentversion/run
done
dotnet build Programs.slnx -nologo -v q
client=$top/stubs/ClientStub/$out/ClientStub.exe
cp "$client" stubs/www/FileMagt/MellalixUpdate/Mellalix.exe
cp 002_SetNTService/src/$out/* stubs/MstxService/$out/Mstx_Service_CS.exe run/002/
cp "$client" run/002/RmcWinClient.exe
cp "$client" run/002/MstxWinClient.exe
cp 003_MyUtl/src/$out/* run/003/
cp "$client" run/003/MstxWinClient.exe

case "$1 $2" in
"test ") exec dotnet test Programs.slnx --no-build ;;
"start 001")
    # The update server, and the client's folder with its current Mellalix.exe running.
    python3 -m http.server 8090 --bind 127.0.0.1 --directory stubs/www >/dev/null 2>&1 &
    trap "kill $!" EXIT
    cd run/001
    printf '[Update]\r\nType=download\r\nVisible=%s\r\nUrl=http://127.0.0.1:8090/FileMagt/MellalixUpdate/\r\n' \
        "${VISIBLE:-false}" > Mellalix.ini
    cp "$client" Mellalix.exe
    mono Mellalix.exe &
    sleep 3
    mono "$top/001_SockClientUpdate/src/$out/SockClientUpdate.exe" /upd || echo "SockClientUpdate: exit code $?"
    sleep 3
    xwininfo -root -tree | grep FrmCltMain || true
    ls -l . temp
    cat Mellalix.ini ;;
"start 002") cd run/002 && exec mono SetNTService.exe ;;
"start 003") cd run/003 && exec mono MyUtl.exe ;;
" ") ;;
*) sed -n 4,8p "$0"; exit 2 ;;
esac
