#!/bin/bash
# Installs what is missing, builds, starts the web stand-in for the tests and runs them under
# Mono inside xvfb-run. Ends with a line "N passed, N failed".
cd "$(dirname "$0")"
need=""
for p in mono-devel xvfb xauth xdg-utils cups printer-driver-cups-pdf; do
  dpkg -s $p >/dev/null 2>&1 || need="$need $p"
done
if [ -n "$need" ]; then
  apt-get update -qq && DEBIAN_FRONTEND=noninteractive apt-get install -y -qq $need >/dev/null || exit 1
fi
dotnet build stubs -nologo -v q || exit 1
dotnet build tests -nologo -v q || exit 1

data=$(mktemp -d)
echo "tester:secret" > "$data/accounts.txt"
mono stubs/bin/Debug/net48/ValdefenServer.exe 8765 "$data" > "$data/server.log" 2>&1 &
trap "kill $! 2>/dev/null" EXIT
sleep 2
export VALDEFEN_STUB_URI=http://127.0.0.1:8765/sam/ VALDEFEN_STUB_DATA="$data"

runner=$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')xunit.runner.console/2.9.3/tools/net472/xunit.console.exe
# The pages the tests open go to an xdg-open that opens nothing, so no browser starts.
mkdir -p "$data/bin" && printf '#!/bin/sh\nexit 0\n' > "$data/bin/xdg-open" && chmod +x "$data/bin/xdg-open"
PATH="$data/bin:$PATH" MONO_IOMAP=all timeout 1200 xvfb-run -a mono "$runner" tests/bin/Debug/net48/Valdefen.Tests.dll -noappdomain > "$data/out.txt" 2>&1 < /dev/null
rc=$?
cat "$data/out.txt"
sed -nE 's/.*Total: ([0-9]+), Errors: ([0-9]+), Failed: ([0-9]+), Skipped: ([0-9]+).*/\1 \2 \3 \4/p' "$data/out.txt" |
  { read total errors failed skipped; echo "$((total - errors - failed - skipped)) passed, $((failed + errors)) failed, ${skipped:-0} skipped"; }
exit $rc
