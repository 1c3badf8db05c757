#!/usr/bin/env bash
# Starts the tray program here, under Mono and Xvfb, with its stand-ins: the two HTTPS hosts that its code names
# (app.portal.example, app.brirezo.example) are answered by the stand-in server (stubs/servers, back end Portal.vb)
# on 127.0.0.1:443 through a hosts entry and a self-signed certificate that Mono trusts (cert-sync).
# The program is installed where it expects its installed copy, and the stand-in serves as version 1.6 a copy of it
# built with its version set to 1.6, so the program updates once and the 1.6 copy then finds itself up to date.
# When no session is saved, it signs in through the stand-in's Google sign-in, as the browser would hand it back.
# `stubs/start-desktop.sh setup` only prepares the machine (hosts entry, certificate): the tests need that too.
set -euo pipefail
cd "$(dirname "$0")/.."
grep -q "app.portal.example" /etc/hosts || echo "127.0.0.1 app.portal.example app.brirezo.example" >> /etc/hosts
d="${XDG_CONFIG_HOME:-$HOME/.config}/.mono/httplistener"
if [ ! -f "$d/443.pvk" ]; then
  mkdir -p "$d"
  openssl req -x509 -newkey rsa:2048 -nodes -days 3650 -subj /CN=app.portal.example \
    -addext "subjectAltName=DNS:app.portal.example,DNS:app.brirezo.example" -addext "basicConstraints=critical,CA:TRUE" \
    -keyout "$d/443.key" -out "$d/443.pem" 2>/dev/null
  openssl x509 -in "$d/443.pem" -outform DER -out "$d/443.cer"
  openssl rsa -in "$d/443.key" -outform PVK -pvk-none -out "$d/443.pvk" 2>/dev/null
  cert-sync --user "$d/443.pem" >/dev/null
fi
[ "${1:-}" = setup ] && exit 0

dotnet build src/Desktop -nologo -v q
dotnet build stubs/servers -nologo -v q
out=src/Desktop/bin/Debug/net48
data="${XDG_DATA_HOME:-$HOME/.local/share}"
inst="$data/Programs/Brirezo"
mkdir -p "$inst"
cp "$out"/*.exe "$out"/*.dll "$out"/*.config "$inst"/
# The served copy is built from a temporary copy of the sources, with every 1.5 the code names set to 1.6.
kopia=$(mktemp -d)
tar -c --exclude=bin --exclude=obj src/Desktop stubs/WebView2 | tar -x -C "$kopia"
sed -i 's/1\.5/1.6/g' "$kopia"/src/Desktop/*.cs "$kopia"/src/Desktop/Desktop.csproj
dotnet build "$kopia/src/Desktop" -nologo -v q
cp "$kopia/$out/Brirezo.exe" stubs/servers/bin/Debug/net48/data/Brirezo-1.6.exe
rm -rf "$kopia"
mono stubs/servers/bin/Debug/net48/StandInServers.exe --port 8767 --https-hosts app.portal.example,app.brirezo.example &
server=$!
# The stand-ins stay while a copy of the program runs: an update quits the copy started here, and the downloaded one
# (in the data folder's aktualizacia/) takes the installed one's place and starts it again.
trap 'while pgrep -f "$inst/Brirezo.exe|$data/Brirezo/aktualizacia/" >/dev/null; do sleep 2; done
  kill $server ${xvfb:-} ${tray:-} 2>/dev/null' EXIT
sleep 2
if [ -z "${DISPLAY:-}" ]; then
  Xvfb :77 -screen 0 1400x900x24 & xvfb=$!
  export DISPLAY=:77
  sleep 1
fi
# A tray for the icon (Debian's trayer), where it is installed.
if command -v trayer >/dev/null; then trayer --edge bottom --align right --widthtype request & tray=$!; fi
odkaz=
grep -qs '^cookie=.' "$data/Brirezo/nastavenia.txt" ||
  odkaz=$(curl -s --cacert "$d/443.pem" -D - -o /dev/null https://app.brirezo.example/prihlasenie/google?aplikacia=windows | sed -n 's/^[Ll]ocation: *//p' | tr -d '\r')
mono "$inst/Brirezo.exe" "$@" ${odkaz:+"$odkaz"}
