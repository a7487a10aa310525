#!/usr/bin/env bash
# STAND-IN: starts the instrument stand-in (Instrument/) behind a pseudo-terminal pair made by
# socat. The program's end is the link named first (default /dev/ttyUSB0, a name that Mono's
# SerialPort.GetPortNames lists); the stand-in's options follow it (see Instrument/Instrument.vb).
# Run the program with LD_PRELOAD=stubs/ptyioctl.so so that its SerialPort opens the link.
here=$(cd "$(dirname "$0")" && pwd)
port=${1:-/dev/ttyUSB0}
shift
exec socat pty,raw,echo=0,link="$port" EXEC:"mono $here/Instrument/bin/Debug/net48/Instrument.exe $*"
