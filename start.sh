#!/usr/bin/env bash
# Starts the program under Mono and Xvfb against the stand-ins in stubs/: the server stand-in on
# port 8099 (reached through http_proxy) and a copy of the game data folder (APPDATA). Settings,
# cache, game data and uploads live in run/; delete it for a fresh start.
set -e
cd "$(dirname "$0")"
dotnet build src/ActiveDossierUploader.vbproj -v q -nologo
dotnet build stubs/server/AduServer.vbproj -v q -nologo
run=$PWD/run
if [ ! -d "$run" ]; then
  mkdir -p "$run/home" "$run/www/download"
  cp -r stubs/gamedata "$run/game"
  cp -r stubs/server/data/. "$run/www/"
  touch -d '1 hour ago' "$run"/game/WoT/replays/*.wotreplay
fi
cp src/bin/Debug/ActiveDossierUploader.exe "$run/www/download/"
# Ends the stand-in that the last start left running, and only that one.
if [ -f "$run/server.pid" ] && ps -p "$(cat "$run/server.pid")" -o args= | grep -q AduServer.exe; then
  kill "$(cat "$run/server.pid")"
fi
mono stubs/server/bin/Debug/AduServer.exe 8099 "$run/www" "$run/uploads" > "$run/server.log" 2>&1 &
echo $! > "$run/server.pid"
if [ -z "$DISPLAY" ]; then
  export DISPLAY=:99
  pgrep -f "Xvfb :99" > /dev/null || (Xvfb :99 -screen 0 1280x1024x24 > /dev/null 2>&1 &)
  sleep 1
fi
echo "Display $DISPLAY; screenshot: DISPLAY=$DISPLAY import -window root shot.png"
cd src/bin/Debug
HOME="$run/home" APPDATA="$run/game" MONO_IOMAP=all http_proxy=http://127.0.0.1:8099 \
  exec mono ActiveDossierUploader.exe
