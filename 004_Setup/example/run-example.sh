#!/bin/bash
# Starts Setup on the example package: assembles bin/ and these files in a package folder, then runs
# Setup.exe from it (the wizard installs into /tmp/ExampleViewer unless another folder is typed).
here=$(cd "$(dirname "$0")" && pwd); root=$(cd "$here/../.." && pwd)
pkg=${1:-/tmp/ExampleSetupPackage}
mkdir -p "$pkg" && cp -r "$root/bin/." "$pkg/" && cp -r "$here/." "$pkg/" && rm -f "$pkg/run-example.sh"
exec "$root/stubs/xvfb-run.sh" mono "$pkg/Setup.exe"
