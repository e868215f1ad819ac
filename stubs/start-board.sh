#!/usr/bin/env bash
# Starts the board stand-in (stubs/board, not the real board) on a pseudo-terminal pair made by
# socat: the program's side is $PORT_LINK (default /dev/ttyUSB90), the stand-in's $BOARD_LINK
# (default /tmp/board). Both run in the background; the stand-in's log is $BOARD_LOG (default
# /tmp/board.log), the process ids go to $BOARD_PIDS (default /tmp/board.pids).
# Usage: stubs/start-board.sh eeprom|flash|nvm [flight-recorder file]   (re)starts the board
#        stubs/start-board.sh stop    stops the board; the line stays, as with a board switched off
#        stubs/start-board.sh down    stops the board and the line
# Start the program with the same MONO_CONFIG=stubs/mono-pty.config so it can open the pty.
set -eu
here=$(cd "$(dirname "$0")" && pwd)
PORT_LINK=${PORT_LINK:-/dev/ttyUSB90}
BOARD_LINK=${BOARD_LINK:-/tmp/board}
BOARD_LOG=${BOARD_LOG:-/tmp/board.log}
BOARD_PIDS=${BOARD_PIDS:-/tmp/board.pids}
line_pids=$(head -2 "$BOARD_PIDS" 2>/dev/null || true)
board_pid=$(sed -n 3p "$BOARD_PIDS" 2>/dev/null || true)
[ -n "$board_pid" ] && { kill "$board_pid" 2>/dev/null || true; sleep 0.3; }
if [ "${1:-}" = down ]; then kill $line_pids 2>/dev/null || true; rm -f "$BOARD_PIDS"; exit 0; fi
if [ -z "$line_pids" ] || ! kill -0 $line_pids 2>/dev/null; then
  kill $line_pids 2>/dev/null || true
  socat pty,raw,echo=0,link="$PORT_LINK" pty,raw,echo=0,link="$BOARD_LINK" >/dev/null 2>&1 &
  line_pids=$!
  for _ in $(seq 50); do [ -e "$PORT_LINK" ] && [ -e "$BOARD_LINK" ] && break; sleep 0.1; done
  # Holds the board's end open, so the line stays while no board runs.
  sleep infinity 3<>"$BOARD_LINK" >/dev/null 2>&1 &
  line_pids="$line_pids $!"
fi
printf '%s\n%s\n' $line_pids > "$BOARD_PIDS"
[ "${1:-}" = stop ] && exit 0
exe="$here/board/bin/Debug/net48/Board.exe"
[ -f "$exe" ] || dotnet build "$here/board/Board.vbproj" -nologo -v q >/dev/null 2>&1
rm -f "$BOARD_LOG"
MONO_CONFIG="$here/mono-pty.config" mono "$exe" "$BOARD_LINK" "$@" > "$BOARD_LOG" 2>&1 &
echo $! >> "$BOARD_PIDS"
for _ in $(seq 50); do grep -q "^board " "$BOARD_LOG" 2>/dev/null && break; sleep 0.1; done
