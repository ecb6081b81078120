#!/usr/bin/env bash
# Stand-in for the controller board: makes a serial line from a pty pair (socat), the program's end
# at $BOARD_PORT (default /dev/ttyUSB9, so Mono lists it; needs root), starts the board stand-in
# (stubs/Board) on the other end, writing its memory to $BOARD_EEP (default /tmp/board.EEP), runs
# the given command against it and stops the board after.  Usage: bash stubs/board.sh COMMAND...
set -eu
here=$(cd "$(dirname "$0")" && pwd)
run=$(mktemp -d)
export BOARD_PORT=${BOARD_PORT:-/dev/ttyUSB9} BOARD_EEP=${BOARD_EEP:-/tmp/board.EEP}
# Part of the stand-in: Mono's SerialPort sets DTR and RTS on open, which a pty lacks ("Inappropriate
# ioctl for device"); this copy of the machine's Mono config maps that call to one that succeeds.
sed 's|<configuration>|&\n<dllmap dll="MonoPosixHelper"><dllentry dll="libc.so.6" name="set_signal" target="abs"/></dllmap>|' \
  /etc/mono/config > "$run/config"
export MONO_CONFIG=$run/config
dotnet build "$here/Board" -o "$run/board" -nologo -v q >/dev/null
socat pty,raw,echo=0,link="$BOARD_PORT" pty,raw,echo=0,link="$run/board.pty" & socat_pid=$!
while [[ ! -e $BOARD_PORT || ! -e $run/board.pty ]]; do sleep 0.1; done
mono "$run/board/Board.exe" "$run/board.pty" "$BOARD_EEP" & board_pid=$!
trap 'kill $board_pid $socat_pid 2>/dev/null; rm -rf "$run"' EXIT
"$@"
