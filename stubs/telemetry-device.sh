#!/bin/bash
# Stand-in for the telemetry device: a pseudo-terminal pair made with socat. The program opens
# one end (its path typed into the Com Port box); "send" writes lines into the other end, each
# ended with CR as the device ends them.
#   stubs/telemetry-device.sh start        makes the pair and keeps it until killed
#   stubs/telemetry-device.sh send LINE... writes each LINE to the device end
# TELEMETRY_PORT and TELEMETRY_DEVICE set the two paths.
PORT=${TELEMETRY_PORT:-/tmp/ttyTelemetry}
DEVICE=${TELEMETRY_DEVICE:-/tmp/ttyTelemetryDevice}
case "$1" in
    start) exec socat pty,raw,echo=0,link="$PORT" pty,raw,echo=0,link="$DEVICE" ;;
    send) shift; printf '%s\r' "$@" > "$DEVICE" ;;
    *) echo "usage: $0 start | send LINE..." >&2; exit 2 ;;
esac
