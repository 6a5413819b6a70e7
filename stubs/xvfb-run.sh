#!/bin/bash
# Runs a command with a display: the one set, or a private Xvfb with a window manager (openbox) started for it.
export MONO_IOMAP=all
if [ -n "$DISPLAY" ]; then exec "$@"; fi
fifo=$(mktemp -u); mkfifo "$fifo"
Xvfb -displayfd 3 -screen 0 1280x1024x24 -nolisten tcp 3>"$fifo" >/dev/null 2>&1 &
xpid=$!
read -r -t 20 n <"$fifo"; rm -f "$fifo"
export DISPLAY=:${n:?Xvfb did not start}
# A desktop always has a window manager; without one no form is ever activated.
openbox >/dev/null 2>&1 &
wpid=$!
trap 'kill $wpid $xpid 2>/dev/null' EXIT
"$@"
