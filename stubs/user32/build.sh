#!/usr/bin/env bash
# Builds the user32 stand-in under every name the code's DllImports ask for, into out/native.
set -euo pipefail
cd "$(dirname "$0")/../.."
mkdir -p out/native
gcc -shared -fPIC -O2 -o out/native/libuser32.dll.so stubs/user32/user32.c
cp out/native/libuser32.dll.so out/native/libUSER32.DLL.so
cp out/native/libuser32.dll.so out/native/libUser32.dll.so
