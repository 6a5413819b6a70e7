#!/bin/bash
# Starts a program of the suite from bin/ under Mono: ./run.sh NAME [arguments]
here=$(cd "$(dirname "$0")" && pwd)
name=${1:?usage: ./run.sh NAME [arguments]}; shift
# Host-program stand-ins (notepad.exe) are found on PATH, as on Windows.
export PATH="$here/bin:$PATH"
exec "$here/stubs/xvfb-run.sh" mono "$here/bin/${name%.exe}.exe" "$@"
