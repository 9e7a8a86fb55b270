#!/bin/bash
# Device stand-in for the robot: `stubs/hexapod.sh COM3` makes a pseudo-terminal linked as ./COM3
# in the current folder and answers each command line it receives with "Received: <command>".
# It runs until it is ended; socat then removes the link.
if [ "$1" = --answer ]; then
    while IFS= read -r command; do
        command=${command//$'\r'/}
        [ -n "$command" ] && printf 'Received: %s\r\n' "$command"
    done
    exit 0
fi
exec socat pty,raw,echo=0,link="$1" EXEC:"bash $(realpath "$0") --answer"
