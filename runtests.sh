#!/usr/bin/env bash
# Builds everything and runs the tests under Mono; ends on a plain "N passed, N failed" line.
# Windows Forms under Mono needs an X display: without one, a private Xvfb is started.
cd "$(dirname "$0")"
export MONO_IOMAP=all
# Mono's inotify file watcher now and then fails with "object_op" when the program switches a
# watcher off and on again quickly; its managed (polling) watcher has no such race.
export MONO_MANAGED_WATCHER=1
if [ -z "${DISPLAY:-}" ]; then
    for n in $(seq 90 120); do [ -e /tmp/.X$n-lock ] || break; done
    Xvfb :$n -screen 0 1024x768x24 -nolisten tcp >/dev/null 2>&1 & XVFB=$!
    trap 'kill $XVFB 2>/dev/null' EXIT
    export DISPLAY=:$n
    for i in $(seq 50); do xdpyinfo >/dev/null 2>&1 && break; sleep 0.1; done
fi
log=$(mktemp)
dotnet test MarkupTree.slnx 2>&1 | tee "$log"; rc=${PIPESTATUS[0]}
awk '/(Passed|Failed)! +- +Failed:/ { gsub(/,/,""); for(i=1;i<=NF;i++){ if($i=="Failed:")f+=$(i+1); if($i=="Passed:")p+=$(i+1); if($i=="Skipped:")s+=$(i+1) } }
     END { printf "%d passed, %d failed, %d skipped\n", p, f, s }' "$log"
rm -f "$log"
exit $rc
