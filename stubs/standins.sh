#!/usr/bin/env bash
# Runs the command it is given with the stand-ins up (see README): the service on 127.0.0.1,
# reached through http_proxy, with a certificate for service.example made here and trusted in a
# Mono user store of the logs' own (XDG_CONFIG_HOME); a device in download mode on /dev/ttyUSB0 that reports the
# motherboard CHMB01; the page renderer; the serial-line shim; and an Xvfb display where none is
# set. Build first: dotnet build tests. Logs: $STANDINS_LOGS (default /tmp/pcmanager-standins).
set -u
stubs=$(cd "$(dirname "$0")" && pwd)
logs=${STANDINS_LOGS:-/tmp/pcmanager-standins}
port=${SERVICE_PORT:-18080}
mkdir -p "$logs" && : > "$logs/device.log"
gcc -shared -fPIC -o "$stubs/ptyioctl.so" "$stubs/ptyioctl.c" -ldl || exit 1
if [ ! -f "$logs/service.pfx" ]; then
  openssl req -x509 -newkey rsa:2048 -nodes -subj /CN=service.example -addext subjectAltName=DNS:service.example \
    -days 3650 -keyout "$logs/service.key" -out "$logs/service.crt" 2> /dev/null &&
  openssl pkcs12 -export -legacy -inkey "$logs/service.key" -in "$logs/service.crt" -out "$logs/service.pfx" -passout pass: || exit 1
fi
export XDG_CONFIG_HOME=$logs/config
cert-sync --user "$logs/service.crt" > /dev/null || exit 1

mono "$stubs/Service/bin/Service.exe" "$port" "$stubs/Service/accounts.txt" "$stubs/Service/data" "$logs/service.pfx" > "$logs/service.log" 2>&1 &
service=$!
socat PTY,link=/dev/ttyUSB0,raw,echo=0 EXEC:"mono $stubs/Device/bin/Device.exe CHMB01" 2>> "$logs/device.log" &
device=$!
trap 'kill $service $device 2>/dev/null' EXIT
sleep 1

export http_proxy=http://127.0.0.1:$port MONO_BROWSER_ENGINE=webkit MONO_IOMAP=all
export MONO_PATH=$stubs/MonoWebKit/bin LD_PRELOAD=$stubs/ptyioctl.so
if [ -n "${DISPLAY:-}" ]; then
  "$@"
else
  xvfb-run -a -s "-screen 0 1024x768x24" "$@"
fi
