#!/usr/bin/env bash
# The start command. Builds the program, installs it with its data files into
# /Program Files/IdentificationTag (where MONO_IOMAP=all puts the code's \Program Files\ paths),
# starts the printer stand-in (socat: a pseudo-terminal linked as SetupInfo's PortName in that
# folder, appending what the program sends to printer.out there) and runs the program under Mono.
# Standard input is the scanner: each line is one scan. An installed SetupInfo.xml is kept, since
# the settings dialog rewrites it. LD_PRELOAD splits at spaces, so the preload comes from the build.
set -eu
printer= program= screen=
root=$(cd "$(dirname "$0")/.." && pwd)
app="/Program Files/IdentificationTag"
dotnet build "$root/src/IdentificationTag.vbproj" -v q -nologo >&2
mkdir -p "$app"
for file in "$root"/src/bin/Debug/net48/*; do
  case "$(basename "$file")" in
    SetupInfo.xml) [ -e "$app/SetupInfo.xml" ] || cp "$file" "$app/" ;;
    *) cp -a --remove-destination "$file" "$app/" ;;
  esac
done
port=$(sed -n 's/.*<PRINT .*PortName="\([^"]*\)".*/\1/p' "$app/SetupInfo.xml")
cd "$app"
rm -f "$port"
socat -u "PTY,link=$app/$port,raw,echo=0,wait-slave" "OPEN:$app/printer.out,creat,append" &
printer=$!
trap 'kill $printer $program $screen 2>/dev/null || true' EXIT
while [ ! -e "$port" ]; do sleep 0.1; done
if [ -z "${DISPLAY:-}" ]; then
  display=99
  while [ -e "/tmp/.X$display-lock" ]; do display=$((display + 1)); done
  Xvfb ":$display" -screen 0 640x480x24 -nolisten tcp & screen=$!
  export DISPLAY=":$display"
  sleep 1
fi
MONO_IOMAP=all LD_PRELOAD="$root/src/bin/Debug/net48/libptyioctl.so" mono IdentificationTag.exe <&0 & program=$!
# Application.Exit called inside a modal dialog (the settings dialog's 設定) closes every window under
# Mono but leaves the main message loop running: once no window is left on the display, the program
# is ended here, as it ends on the device. A window closing during the search makes xdotool fail with
# an X error and list nothing: its error text counts as a window, so that this does not end the program.
shown=
while kill -0 $program 2>/dev/null; do
  if [ -n "$(xdotool search --onlyvisible --name . 2>&1)" ]; then shown=1
  elif [ -n "$shown" ]; then kill $program; fi
  sleep 1
done
wait $program || true
