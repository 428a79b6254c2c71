# Stand-in for a serial line on this machine, sourced by stubs/start and tests/run: a connected
# pty pair (socat). Its end /dev/ttyUSB0 shows in Mono's SerialPort.GetPortNames, for DataView to
# open; the other end, $device_end, is the device's. It builds stubs/modem_lines.c, which lets
# Mono's SerialPort open a pty, into $modem_lines, and ends the pair when the script exits.
stubs=$(cd "$(dirname "${BASH_SOURCE[0]}")" && pwd)
work=$(mktemp -d)
modem_lines=$work/modem_lines.so
device_end=$work/device
trap 'kill $(jobs -p) 2>/dev/null; rm -rf "$work"' EXIT
gcc -shared -fPIC -o "$modem_lines" "$stubs/modem_lines.c" -ldl
socat pty,raw,echo=0,link=/dev/ttyUSB0 pty,raw,echo=0,link="$device_end" &
for i in $(seq 50); do [ -e /dev/ttyUSB0 ] && [ -e "$device_end" ] && break; sleep 0.1; done
