#!/usr/bin/env bash
# Lays out an install folder in a temporary folder: the built program, serialkey.txt and
# serverip.info beside it, and the stand-in edition installed as AFB-Enterprise_Client. Starts the
# program there for 8 seconds, then shows what the stand-in recorded when it was started.
# Form1's Windows paths (Dir\file) name, on Linux, one file whose name holds the backslash: the
# marker, the key files and their copies are laid out in that form, and the stand-in's
# serialkey.txt and serverip.info link to the copies.
set -e
cd "$(dirname "$0")/../.."
dotnet build src -c Release -v q --nologo >/dev/null
dotnet build stubs/Edition -c Release -v q --nologo >/dev/null
inst=$(mktemp -d)/inst
mkdir -p "$inst/AFB-Enterprise_Client"
cp src/bin/Release/net48/ValsaRio.exe* src/bin/Release/net48/System.*.dll "$inst"
cp stubs/Edition/bin/Release/net48/Edition.exe "$inst/AFB-Enterprise_Client/AFBSoft.exe"
touch "$inst/AFB-Enterprise_Client\\afbsoft.exe"
echo DEMO-KEY > "$inst\\serialkey.txt"
echo 127.0.0.1 > "$inst\\serverip.info"
for name in serialkey.txt serverip.info; do
    ln -s "$inst\\AFB-Enterprise_Client\\$name" "$inst/AFB-Enterprise_Client/$name"
done
cd "$inst"
timeout 8 xvfb-run -a mono ValsaRio.exe || true
cat AFB-Enterprise_Client/started.txt
