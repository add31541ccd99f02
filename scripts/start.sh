#!/bin/bash
# Starts the program on the camera stand-in, which presents one GigE and one USB3 camera, and on
# the stage stand-in (options: the stand-in's), on $DISPLAY or else under Xvfb. The program runs in
# a private mount namespace where the stage's port covers the machine's serial ports.
source "$(dirname "${BASH_SOURCE[0]}")/setup.sh"
source scripts/stage.sh "$@"
export MVCAM_DEVICES="${MVCAM_DEVICES-GigE,MV-CA013-20GM,,127.0.0.2;USB3,MV-CA016-10UM,Left,00D12345678}"
program="env LD_PRELOAD=$PTY_SHIM mono src/bin/Release/net48/BasicDemo.exe"
if [ -n "$DISPLAY" ]; then in_stage_namespace $program; else in_stage_namespace xvfb-run -a -s "-screen 0 1280x800x24" $program; fi
