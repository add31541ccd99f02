#!/bin/bash
# Starts the program on the camera stand-in, which presents one GigE and one USB3 camera, on
# $DISPLAY or else under Xvfb.
source "$(dirname "${BASH_SOURCE[0]}")/setup.sh"
export MVCAM_DEVICES="${MVCAM_DEVICES-GigE,MV-CA013-20GM,,127.0.0.2;USB3,MV-CA016-10UM,Left,00D12345678}"
program="mono src/bin/Release/net48/BasicDemo.exe"
if [ -n "$DISPLAY" ]; then exec $program; else exec xvfb-run -a -s "-screen 0 1280x800x24" $program; fi
