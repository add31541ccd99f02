#!/bin/bash
# Starts the stage stand-in: socat makes a pseudo-terminal pair; the stand-in answers on one end
# (stage.pty) and the program's end is linked as COM3 in the working folder. The stand-in's options
# (--minus, --plus, --scale) are this script's arguments; its log is stage.log. Also builds the
# LD_PRELOAD shim that lets Mono's SerialPort open a pseudo-terminal, and defines in_stage_namespace.
# Sourced after setup.sh, from the program's working folder.
stubs="$(cd "$(dirname "${BASH_SOURCE[0]}")/../stubs" && pwd)"
mkdir -p "$stubs/pty-shim/bin"
gcc -shared -fPIC -O2 -o "$stubs/pty-shim/bin/libptyshim.so" "$stubs/pty-shim/ptyshim.c" -ldl
export PTY_SHIM="$stubs/pty-shim/bin/libptyshim.so"
rm -f COM3 stage.pty
socat pty,raw,echo=0,link=COM3 pty,raw,echo=0,link=stage.pty &
socat_pid=$!
for _ in $(seq 50); do [ -e COM3 ] && [ -e stage.pty ] && break; sleep 0.1; done
mono "$stubs/StageController/bin/Release/net48/StageController.exe" stage.pty "$@" >stage.log 2>&1 &
stage_pid=$!
trap 'kill $stage_pid $socat_pid 2>/dev/null; rm -f COM3 stage.pty' EXIT

# Runs a command in a private mount namespace where the stage's pseudo-terminal is bind-mounted
# over each of the machine's serial ports, so that Auto search finds the stage and never opens them.
in_stage_namespace() {
    unshare -m bash -c 'for port in /dev/ttyS* /dev/ttyUSB* /dev/ttyACM*; do
            if [ -e "$port" ]; then mount --bind "$(readlink -f COM3)" "$port" || exit 1; fi
        done
        exec "$@"' bash "$@"
}
