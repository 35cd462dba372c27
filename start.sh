#!/bin/bash
# Builds, then starts on this machine the site stand-in (port 8080, account associate-22 /
# password), the FTP server (port 2121, user amazon / amazon; the uploaded pages land in ./ftp)
# and the program from its output folder, with the browser stand-in pointed at the site.
# Arguments go to the program (such as /auto).
set -e
cd "$(dirname "$0")"
dotnet build WebSiteAutoGenToolForAmazon.slnx -v q -nologo
mkdir -p ftp/coffee ftp/tea ftp/juice
mono stubs/Site/bin/Debug/net48/Site.exe 8080 associate-22 password &
site=$!
/usr/bin/python3 -m pyftpdlib -i 127.0.0.1 -p 2121 -w -d ftp -u amazon -P amazon 2>/dev/null &
ftp=$!
trap 'kill $site $ftp' EXIT
cd src/bin/Debug/net48
WEBBROWSER_SERVER=http://127.0.0.1:8080/ MONO_IOMAP=all mono WebSiteAutoGenToolForAmazon.exe "$@"
