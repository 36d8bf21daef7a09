#!/usr/bin/env bash
# Builds every part and runs the test suite under Mono (inside a virtual display for the forms).
set -euo pipefail
cd "$(dirname "$0")"
dotnet build TeamTexter.slnx -nologo -v:q
packages=$(dotnet nuget locals global-packages -l | sed 's/^[^:]*: *//')
# The runner is started from the tests' folder, so the program's "program folder" is that folder.
bin=tests/TeamTexter.Tests/bin/Debug/net48
cp "$packages"/xunit.runner.console/2.9.3/tools/net48/* "$bin"/
# The printer for the print test: a cupsd of this run's own, on a socket in a temporary folder,
# with CUPS's PDF printer as the default; the tests find it through CUPS_SERVER.
PATH="$PATH:/usr/sbin"
CUPSDIR=$(mktemp -d)
mkdir -p "$CUPSDIR/spool" "$CUPSDIR/tmp"
cat >"$CUPSDIR/cupsd.conf" <<EOF
Listen $CUPSDIR/cups.sock
Browsing No
<Policy default>
  <Limit All>
    Order deny,allow
  </Limit>
</Policy>
EOF
cat >"$CUPSDIR/cups-files.conf" <<EOF
ServerRoot $CUPSDIR
StateDir $CUPSDIR
CacheDir $CUPSDIR
RequestRoot $CUPSDIR/spool
TempDir $CUPSDIR/tmp
ErrorLog $CUPSDIR/error_log
AccessLog $CUPSDIR/access_log
PageLog $CUPSDIR/page_log
SystemGroup root
EOF
cupsd -f -c "$CUPSDIR/cupsd.conf" -s "$CUPSDIR/cups-files.conf" &
CUPSPID=$!
trap 'kill $CUPSPID 2>/dev/null || true; wait $CUPSPID 2>/dev/null || true; rm -rf "$CUPSDIR" || true' EXIT
export CUPS_SERVER="$CUPSDIR/cups.sock"
for i in $(seq 30); do [[ "$(lpstat -r 2>&1)" == *"is running"* ]] && break; sleep 1; done
[[ "$(lpstat -r 2>&1)" == *"is running"* ]] || { cat "$CUPSDIR/error_log"; exit 1; }
lpadmin -p PDF -v cups-pdf:/ -m lsb/usr/cups-pdf/CUPS-PDF_opt.ppd -E
lpadmin -d PDF
export MONO_IOMAP=all
status=0
# The main-window tests run in a process of their own: the program's start allows one start in a process.
# A window manager, so that the main window can be minimized (the new-mail popup test).
xvfb-run -a -s "-screen 0 1280x1024x24 -noreset" bash -c '
    openbox &
    status=0
    for part in "-notrait Part=MainWindow" "-trait Part=MainWindow"; do
        mono "$0"/xunit.console.exe "$0"/TeamTexter.Tests.dll -parallel none -noappdomain $part || status=$?
    done
    exit $status' "$bin" | tee test-output.txt || status=$?
# The plain closing line: passed and failed counts from the runner's summary.
sed -n 's/.*Total: \([0-9]*\), Errors: \([0-9]*\), Failed: \([0-9]*\), Skipped: \([0-9]*\).*/\1 \2 \3 \4/p' test-output.txt |
    awk '{ t += $1; e += $2; f += $3; s += $4 } END { print t - e - f - s " passed, " e + f " failed, " s " skipped" }'
rm -f test-output.txt
exit $status
