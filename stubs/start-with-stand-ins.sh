#!/usr/bin/env bash
# Starts the program (under Xvfb) with the stand-ins of stubs/ in reach: the web hosts answered by WebHost through
# http_proxy, the mail server by MailSink, and the outside programs by copies of Started (the desktop's opener,
# xdg-open, and mailto: for Mono, from the folder Desktop put first on PATH). Run `bash test.sh` first.
set -euo pipefail
cd "$(dirname "$0")/.."
P=src/bin/Debug/net48; S=stubs/Started/bin/Debug/net48
cp $S/chrome.exe $S/iexplore.exe $S/qs.exe $S/Account.exe $P/
mkdir -p $P/System $P/MHAccess && cp $S/LiveUpdate.exe $P/System/ && cp $S/setpro.exe $S/MHXWin.exe $P/MHAccess/
mkdir -p $P/Desktop && cp $S/xdg-open.exe stubs/Started/xdg-open $P/Desktop/ && ln -sf xdg-open "$P/Desktop/mailto:"
(cd $P && mono qs.exe)
mono stubs/WebHost/bin/Debug/net48/WebHost.exe stubs/WebHost/site 8080 & web=$!
mono stubs/MailSink/bin/Debug/net48/MailSink.exe /tmp/mail 2525 & mail=$!
trap 'kill $web $mail' EXIT
sed -i -e 's|"TradEConnect_SMTP_Server" value="[^"]*"|"TradEConnect_SMTP_Server" value="localhost"|' \
       -e 's|"TradEConnect_SMTP_Port" value="[^"]*"|"TradEConnect_SMTP_Port" value="2525"|' $P/TradEConnect.exe.config
cd $P && xvfb-run -a env PATH="$PWD/Desktop:$PATH" http_proxy=http://127.0.0.1:8080 MONO_IOMAP=all mono TradEConnect.exe
