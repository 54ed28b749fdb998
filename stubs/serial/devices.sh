#!/bin/sh
# Starts the serial device stand-ins of stubs/serial/devices.py, each on the far end of a socat
# pseudo-terminal pair whose near end is linked as COMn in the program's working folder (Mono opens
# a port name such as "COM3" as a path relative to the working folder), and builds ptymodem.so, the
# LD_PRELOAD library without which Mono's SerialPort does not open a pty.
#   devices.sh start WORKDIR DATADIR   port numbers from PORTLETT, PORTCONT, PORTSCAN, PORTPRN
#                                      (default 1 2 3 4), the ini's settings of the same names
#   devices.sh stop DATADIR
# DATADIR gets the device files: awp-counters.txt (made if missing), creom-coins.txt,
# scanner-codes.txt, printer-out.txt, a log per device, ptymodem.so and pids.
# Then run the program from WORKDIR with LD_PRELOAD=DATADIR/ptymodem.so.
set -e
here=$(cd "$(dirname "$0")" && pwd)
if [ "$1" = stop ]; then
  [ -f "$2/pids" ] && while read -r pid; do kill "$pid" 2>/dev/null || true; done < "$2/pids"
  rm -f "$2/pids"
  exit 0
fi
[ "$1" = start ] && [ -n "$3" ] || { echo "usage: $0 start WORKDIR DATADIR | stop DATADIR" >&2; exit 2; }
mkdir -p "$2" "$3"
work=$(cd "$2" && pwd); data=$(cd "$3" && pwd)
gcc -shared -fPIC -o "$data/ptymodem.so" "$here/ptymodem.c" -ldl
[ -f "$data/awp-counters.txt" ] || printf 'CODE=MN03624927S\nIN=2858000\nOUT=2102500\n' > "$data/awp-counters.txt"
touch "$data/creom-coins.txt" "$data/scanner-codes.txt" "$data/printer-out.txt"
for d in awp:${PORTLETT:-1}:awp-counters creom:${PORTCONT:-2}:creom-coins scanner:${PORTSCAN:-3}:scanner-codes printer:${PORTPRN:-4}:printer-out; do
  name=${d%%:*}; rest=${d#*:}; n=${rest%%:*}; file=${rest#*:}
  rm -f "$work/COM$n" "$data/$name.pty"
  socat pty,raw,echo=0,link="$work/COM$n" pty,raw,echo=0,link="$data/$name.pty" 2>>"$data/$name.log" &
  echo $! >> "$data/pids"
  i=0; while [ ! -e "$data/$name.pty" ] || [ ! -e "$work/COM$n" ]; do i=$((i+1)); [ $i -lt 50 ] || exit 1; sleep 0.1; done
  python3 "$here/devices.py" "$name" "$data/$name.pty" "$data/$file.txt" >> "$data/$name.log" 2>&1 &
  echo $! >> "$data/pids"
  echo "$name on $work/COM$n, file $data/$file.txt"
done
echo "run the program in $work with LD_PRELOAD=$data/ptymodem.so"
