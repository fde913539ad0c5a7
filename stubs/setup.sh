#!/bin/bash
# Builds the WinSCP and dtexec stand-in and sets up run/, the working folder of the start and the
# tests: the C: tree that the program names, with native executables under those programs' names
# and the literal backslashed names that Mono looks up before it starts them, and empty placeholders
# for the user's files that the Excel stand-in opens.
set -e
cd "$(dirname "$0")/.."
dotnet build stubs/StandIn -v q -nologo
mkdir -p run && cd run
winscp='C:\Program Files (x86)\WinSCP\winscp.com'
dtexec='C:\Program Files (x86)\Microsoft SQL Server\140\DTS\Binn\dtexec.exe'
for exe in "$winscp" "$dtexec"; do
    real="${exe//\\//}"
    mkdir -p "$(dirname "$real")"
    mkbundle --simple --no-machine-config --no-config -o "$real" ../stubs/StandIn/bin/Debug/net48/StandIn.exe >/dev/null
    ln -sfn "$real" "$exe"
done
stuffs='C:/Users/appuser/Desktop/Stuffs'
mkdir -p "$stuffs"
[ -e "$stuffs/Logs.csv" ] || : > "$stuffs/Logs.csv"
[ -e "$stuffs/Per_Server.xlsm" ] || : > "$stuffs/Per_Server.xlsm"
