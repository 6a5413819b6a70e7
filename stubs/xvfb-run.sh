#!/bin/bash
# Runs a command with a display: the one set, or a private Xvfb started for it.
export MONO_IOMAP=all
if [ -n "$DISPLAY" ]; then exec "$@"; fi
for n in $(seq 90 140); do [ -e /tmp/.X$n-lock ] || break; done
Xvfb :$n -screen 0 1280x1024x24 -nolisten tcp >/dev/null 2>&1 &
xpid=$!
trap 'kill $xpid 2>/dev/null' EXIT
for i in $(seq 50); do [ -e /tmp/.X11-unix/X$n ] && break; sleep 0.1; done
export DISPLAY=:$n
"$@"
