#!/bin/bash
# Starts ConfigToolModbus with the stand-ins from stubs/: a socat pseudo-terminal pair stands for
# the serial cable, and the device stand-in answers on its far end. Arguments go to the device
# stand-in (slave=N, id=XXXXXXXX, register=value); so do lines typed here while it runs.
# In COM Port, pick the port that ends in ttyProgram.
set -e
cd "$(dirname "$0")"
dotnet build src/ConfigToolModbus.vbproj -nologo -v q
dotnet build stubs/Device/Device.vbproj -nologo -v q
locale -a | grep -qi '^en_US.iso88591$' || localedef -i en_US -f ISO-8859-1 en_US.ISO-8859-1
# A fixed folder, so that the port saved in the ini is there again at the next start.
run=/tmp/configtoolmodbus-pty
mkdir -p "$run"
socat pty,raw,echo=0,link="$run/ttyProgram" pty,raw,echo=0,link="$run/ttyDevice" &
socat_pid=$!
trap 'kill $device_pid $socat_pid 2>/dev/null' EXIT
while [ ! -e "$run/ttyDevice" ]; do sleep 0.1; done
mono stubs/Device/bin/Debug/net48/DeviceStandIn.exe "$run/ttyDevice" "$@" 0<&0 &
device_pid=$!
cd src/bin/Debug/net48
DEVICE_STANDIN_PORT="$run/ttyProgram" LANG=en_US.ISO-8859-1 MONO_IOMAP=all mono ConfigToolModbus.exe
