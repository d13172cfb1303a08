#!/bin/bash
# Start command. Builds the updater and the sample application, lays out a run folder (SampleApp.exe, the updater
# in Updater/, C:/Windows/Temp), serves the update information with python's http.server (the update server
# stand-in) and runs the updater under mono; arguments such as -silentmode go on to it.
# UPDATE_VERSION (default 2.0.0.0): the version the server offers. SETUP_FILE (default SampleApp.exe): the file
# its setup URL names; a missing one makes the download fail. APP_SECONDS: keep the application running that long.
set -e
cd "$(dirname "$0")/.."
dotnet build src/UpdaterForms.vbproj -v q -nologo
dotnet build stubs/SampleApp/SampleApp.vbproj -v q -nologo
RUN=$(mktemp -d)
mkdir -p "$RUN/Updater" "$RUN/server" "$RUN/C:/Windows/Temp"
cp -r src/bin/Debug/net48/. "$RUN/Updater/"
cp stubs/SampleApp/bin/Debug/net48/SampleApp.exe "$RUN/"
cp "$RUN/SampleApp.exe" "$RUN/server/"
printf '%s\nhttp://127.0.0.1:8765/%s\n' "${UPDATE_VERSION:-2.0.0.0}" "${SETUP_FILE:-SampleApp.exe}" > "$RUN/server/update.txt"
python3 -m http.server --bind 127.0.0.1 8765 --directory "$RUN/server" >/dev/null 2>&1 & PIDS=$!
if [ -z "$DISPLAY" ]; then Xvfb :99 -noreset >/dev/null 2>&1 & PIDS="$PIDS $!"; export DISPLAY=:99; fi
trap 'kill $PIDS' EXIT
# Mono names a process after its runtime's file, so the application runs in a copy of it named SampleApp.
if [ -n "$APP_SECONDS" ]; then cp "$(readlink -f "$(command -v mono)")" "$RUN/SampleApp"; "$RUN/SampleApp" "$RUN/SampleApp.exe" "$APP_SECONDS" & fi
cd "$RUN"
MONO_IOMAP=all MONO_PATH="$RUN/Updater" mono "$RUN/Updater/UpdaterForms.exe" "$@"
while pgrep -f 'UpdaterForms.exe -self' >/dev/null; do sleep 1; done
echo "Run folder: $RUN"
