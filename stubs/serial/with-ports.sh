#!/bin/bash
# Serial port stand-in: a virtual null-modem per port name. In FOLDER it makes NAME, which the
# program opens (Mono opens a port name relative to its working folder), and NAME.peer, where a
# reader sees what the program writes. It then runs COMMAND with the ioctl shim preloaded, and
# ends the null-modems when COMMAND ends.
# Usage: with-ports.sh FOLDER NAME... -- COMMAND...
here=$(cd "$(dirname "$0")" && pwd)
folder=$1; shift
ports=()
while [ $# -gt 0 ] && [ "$1" != "--" ]; do ports+=("$1"); shift; done
shift
[ "$here/ptyshim.so" -nt "$here/ptyshim.c" ] || gcc -shared -fPIC -o "$here/ptyshim.so" "$here/ptyshim.c" -ldl || exit 1
pids=()
for port in "${ports[@]}"; do
	rm -f "$folder/$port" "$folder/$port.peer"
	socat pty,raw,echo=0,link="$folder/$port" pty,raw,echo=0,link="$folder/$port.peer" &
	pids+=($!)
done
for port in "${ports[@]}"; do
	while [ ! -e "$folder/$port.peer" ] || [ ! -e "$folder/$port" ]; do sleep 0.1; done
done
trap 'kill "${pids[@]}" 2>/dev/null' EXIT
LD_PRELOAD="$here/ptyshim.so${LD_PRELOAD:+:$LD_PRELOAD}" "$@"
