#!/bin/bash
# Starts the chat client in its own folder run/NAME, after the stand-in servers it talks to:
# the Telrotix chat and kiosk stand-in (stubs/TelrotixServer) and Debian's FTP server (pyftpdlib),
# each only unless its port already answers. Usage: ./start.sh [NAME]   (NAME defaults to client1;
# another name starts a second client beside the first).
set -e
cd "$(dirname "$0")"
ROOT=$PWD
NAME=${1:-client1}
CLIENT_OUT=TellerclientAssistant/src/bin/Debug
SERVER_OUT=stubs/TelrotixServer/bin/Debug

# The value of an appSettings key in an App.config.
setting() { sed -n "s/.*key=\"$2\" *value=\"\([^\"]*\)\".*/\1/p" "$1" | head -1; }
# True when something listens on 127.0.0.1 at the port.
answers() { (exec 3<>"/dev/tcp/127.0.0.1/$1") 2>/dev/null; }

# Build when an output is missing or a source changed since the last build here.
mkdir -p run
if [ ! -f "$CLIENT_OUT/Teller_clientAssistant.exe" ] || [ ! -f "$SERVER_OUT/TelrotixServer.exe" ] || [ ! -f run/.built ] ||
   [ -n "$(find TellerclientAssistant ExplorerControls TellerChatLibrary.chatlibrary stubs Directory.Build.props \
           -newer run/.built -type f -not -path '*/bin/*' -not -path '*/obj/*' | head -1)" ]; then
  dotnet build TellerclientAssistant.slnx
  touch run/.built
fi

mkdir -p run/ftp "run/$NAME"
CHAT_PORT=$(setting "$SERVER_OUT/TelrotixServer.exe.config" ChatPort)
if ! answers "$CHAT_PORT"; then
  echo "starting the chat server stand-in (log: run/server.log)"
  nohup mono "$SERVER_OUT/TelrotixServer.exe" >> run/server.log 2>&1 &
  for i in $(seq 50); do answers "$CHAT_PORT" && break; sleep 0.2; done
fi

if ! answers 21; then
  CONFIG=TellerclientAssistant/src/App.config
  echo "starting the FTP server on 127.0.0.1:21 (log: run/ftp.log)"
  nohup /usr/bin/python3 -m pyftpdlib -i 127.0.0.1 -p 21 -u "$(setting $CONFIG FtpUser)" -P "$(setting $CONFIG FtpPassword)" \
        -d run/ftp -w >> run/ftp.log 2>&1 &
  for i in $(seq 50); do answers 21 && break; sleep 0.2; done
fi

# Each client works in its own copy of the build output, so two clients share no folders.
cp -r "$CLIENT_OUT/." "run/$NAME/"
cd "run/$NAME"
export PATH="$ROOT/stubs/explorer:$PATH" MONO_IOMAP=all
grep -qs "^ *[0-9]" /proc/asound/cards || export ALSA_CONFIG_PATH="/usr/share/alsa/alsa.conf:$ROOT/stubs/alsa/null.conf"
if [ -z "$DISPLAY" ]; then
  exec xvfb-run -a mono Teller_clientAssistant.exe
fi
exec mono Teller_clientAssistant.exe
