#!/bin/sh
# Starts the ZalmenoBox assistant (002) as its users start it, with this repository's stand-ins: the portal
# stand-in on 127.0.0.1:8731 (002's app.config), a stand-in box on /dev/ttyUSB0 and the program, under Xvfb
# when no DISPLAY is set. /dev/ttyS0 (this machine's console) is kept out of the program's port search.
#   sh start.sh [enduser|medical|testbox|medicalPatient|pollen|<number>|none] [more QBoxStub options]
# none: no box (the program shows its failure link; start a box later and click retry). Build first.
cd "$(dirname "$0")" || exit 1
. tests/env.sh
bin=bin/Debug/net48 type=${1:-enduser}
[ $# -gt 0 ] && shift
mono stubs/PortalStub/$bin/PortalStub.exe 8731 >/dev/null & pids=$!
if [ "$type" != none ]; then
  socat PTY,link=/dev/ttyUSB0,raw,echo=0 EXEC:"mono $PWD/stubs/QBoxStub/$bin/QBoxStub.exe --type $type $*" & pids="$pids $!"
fi
if [ -z "$DISPLAY" ]; then
  Xvfb :98 -screen 0 1280x1024x24 >/dev/null 2>&1 & pids="$pids $!"
  export DISPLAY=:98
fi
trap 'kill $pids 2>/dev/null' EXIT INT TERM
# EBPATH=DIR: a test box's results folder (DIR/testbox holds its samples), given as the registry gives it.
if [ -n "$EBPATH" ]; then
  reg=$HOME/.mono/registry/CurrentUser/software/belnetia/general && mkdir -p "$reg"
  printf '<values>\n<value name="EBPATH"\ntype="string">%s</value>\n</values>\n' "$EBPATH" > "$reg/values.xml"
fi
sleep 1
unshare -m sh -c '[ ! -e /dev/ttyS0 ] || mount --bind /dev/null /dev/ttyS0 || exit 1; exec mono "$0"' 002_zalmenohappy/src/$bin/zalmenohappy.exe
# A restart (Application.Restart) runs on in a new process: the stand-ins stay until it ends.
while pgrep -f '[z]almenohappy.exe' >/dev/null; do sleep 1; done
