#!/usr/bin/env bash
# Builds and starts the program under Mono with the stand-ins of stubs/ (see README.md).
# Installs nothing: needs the dotnet SDK, mono, libgdiplus and, without a DISPLAY, xvfb-run.
set -eu
here=$(cd "$(dirname "$0")" && pwd)
dotnet build "$here/src/baseCode8a.vbproj" -nologo -v q
export MONO_REGISTRY_PATH="${MONO_REGISTRY_PATH:-$HOME/.mono/registry}" MONO_IOMAP=all
export XDG_OPEN_LOG="${XDG_OPEN_LOG:-$HOME/xdg-open.log}" PATH="$here/stubs:$PATH"
export OUTLOOK_STORE="${OUTLOOK_STORE:-$HOME/outlook-store}"
[ -d "$OUTLOOK_STORE" ] || cp -r "$here/stubs/outlook-store" "$OUTLOOK_STORE"
sh "$here/stubs/dotnet-release.sh"
exe="$here/src/bin/Debug/net48/baseCode8a.exe"
if [ -n "${DISPLAY:-}" ]; then exec mono "$exe"; else exec xvfb-run -a mono "$exe"; fi
