#!/bin/bash
# Starts WinLucy under Mono, with the stand-ins of stubs/: the web server (as the HTTP proxy),
# sound to ALSA's null device, the shutdown stand-in first on PATH, and Xvfb when there is no display.
cd "$(dirname "$0")"
export MONO_IOMAP=all MONO_BROWSER_ENGINE=webkit WINLUCY_AUDIO_NULL=1 ALSA_CONFIG_PATH="/usr/share/alsa/alsa.conf:$PWD/stubs/alsa-null.conf"
export PATH="$PWD/stubs/bin:$PATH"
export MONO_REGISTRY_PATH="$PWD/bin/registry"
CA=$(python3 stubs/webserver/webserver.py --init) && cert-sync --quiet --user "$CA"
python3 stubs/webserver/webserver.py --port 8899 2>>"${TMPDIR:-/tmp}/winlucy-webserver.log" &
server=$!; trap 'kill $server' EXIT
# the printers: the machine's CUPS when it runs one, else the stand-in printers (stubs/printers)
if [ -z "${CUPS_SERVER:-}" ] && [ ! -S /run/cups/cups.sock ] && CUPS_SERVER=$(stubs/printers/start "${TMPDIR:-/tmp}/winlucy-printers"); then
  export CUPS_SERVER; trap "kill $server $(cat "${TMPDIR:-/tmp}/winlucy-printers/cupsd.pid")" EXIT
fi
export http_proxy=http://127.0.0.1:8899 https_proxy=http://127.0.0.1:8899 no_proxy=localhost,127.0.0.1
for i in $(seq 50); do (echo > /dev/tcp/127.0.0.1/8899) 2>/dev/null && break; sleep 0.1; done
# WinLucy is Italian: its numbers ("8,5" pollici) are read in the culture Mono takes from LANG
export LANG=it_IT.UTF-8
# with no display: Xvfb and a window manager (openbox), which gives the windows focus and full screen
if [ -z "${DISPLAY:-}" ]; then
  xvfb-run -a -s "-screen 0 1280x1024x24" sh -c 'openbox & exec mono bin/WinLucy.exe "$@"' sh "$@"
else
  mono bin/WinLucy.exe "$@"
fi
