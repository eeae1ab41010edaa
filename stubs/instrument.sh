#!/bin/bash
# Stands in for the instrument on a serial port: a pty pair made by socat, one end linked as
# ./COM<n> in the current folder (what SerialPort("COM<n>") opens under Mono), the other end
# served by the Modbus RTU slave in stubs/ModbusSlave.
# Usage (from the folder where the program starts):
#   stubs/instrument.sh <COM number> <slave id> [baud] [address=value ...]
# Lines "address=value" typed on its standard input set words while it runs. Ctrl-C, EOF or
# kill stops it. The program must run with MONO_CONFIG=$(stubs/mono-pty.sh).

# Words when none are given: the ID words of src/Devices/Sample1.dv1.
ID_WORDS="0=101 1=1"

STUBS=$(cd "$(dirname "$0")" && pwd)
if [ $# -lt 2 ]; then
    echo "usage: $0 <COM number> <slave id> [baud] [address=value ...]" >&2
    exit 2
fi
COM=$1
ID=$2
shift 2
BAUD=9600
if [ $# -gt 0 ] && [[ $1 != *=* ]]; then BAUD=$1; shift; fi
[ $# -gt 0 ] || set -- $ID_WORDS

OUT=$STUBS/ModbusSlave/bin/Release
if [ ! -f "$OUT/ModbusSlave.exe" ]; then
    dotnet build "$STUBS/ModbusSlave/ModbusSlave.vbproj" -c Release -o "$OUT" >&2 || exit 1
fi

export MONO_CONFIG=$(bash "$STUBS/mono-pty.sh")

TMP=$(mktemp -d)
cleanup() {
    kill $SLAVE $SOCAT 2>/dev/null
    wait 2>/dev/null
    rm -f "./COM$COM"
    rm -rf "$TMP"
}
trap cleanup EXIT
trap 'exit 130' INT
trap 'exit 143' TERM HUP

socat "pty,raw,echo=0,link=./COM$COM" "pty,raw,echo=0,link=$TMP/slave" &
SOCAT=$!
for i in $(seq 50); do
    [ -e "./COM$COM" ] && [ -e "$TMP/slave" ] && break
    sleep 0.1
done

# The slave reads the script's standard input.
mono "$OUT/ModbusSlave.exe" "$TMP/slave" "$ID" "$BAUD" "$@" <&0 &
SLAVE=$!
wait $SLAVE
