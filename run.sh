#!/usr/bin/env bash
# Installs what is missing, builds, and runs the project.
#   ./run.sh test                  build everything and run all test suites
#   ./run.sh start                 build if needed and start GALBERA with the stand-ins
#   ./run.sh example [PIN] [TEXT]  run IxroVex's WWAN example against the modem stand-in
set -euo pipefail
cd "$(dirname "$0")"
ROOT=$PWD
OUT=$ROOT/build
NATIVE=$OUT/native
XUNIT=${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe
export LD_LIBRARY_PATH=$NATIVE${LD_LIBRARY_PATH:+:$LD_LIBRARY_PATH}
export DOTNET_CLI_TELEMETRY_OPTOUT=1 DOTNET_NOLOGO=1

setup() {
  local need=""
  command -v mono >/dev/null || need="$need mono-complete"
  command -v xvfb-run >/dev/null || need="$need xvfb"
  command -v xauth >/dev/null || need="$need xauth"
  command -v gcc >/dev/null || need="$need gcc"
  command -v python3 >/dev/null || need="$need python3"
  if [ -n "$need" ]; then
    apt-get update -qq
    DEBIAN_FRONTEND=noninteractive apt-get install -y -qq $need >/dev/null
  fi
}

build_native() {
  setup
  mkdir -p "$NATIVE"
  if [ -d stubs/coredll ]; then
    gcc -shared -fPIC -O2 -o "$NATIVE/libcoredll.so" stubs/coredll/*.c -lpthread
    ln -sf libcoredll.so "$NATIVE/libCoreDll.so"
  fi
  if [ -d stubs/PtxPinvokeSdk ]; then
    gcc -shared -fPIC -O2 -o "$NATIVE/libPtxPinvokeSdk.so" stubs/PtxPinvokeSdk/*.c
    ln -sf libPtxPinvokeSdk.so "$NATIVE/libPtxSdkCommon.so"
  fi
}

build() {
  build_native
  dotnet build -nologo -v q 001_IxroVex/tests
  dotnet build -nologo -v q 002_GALBERA/tests
  [ ! -d 001_IxroVex/example ] || dotnet build -nologo -v q 001_IxroVex/example
}

# Runs one xunit assembly under Xvfb and adds its counts to the totals.
PASSED=0; FAILED=0; SKIPPED=0
run_suite() {
  local log; log=$(mktemp)
  local rc=0
  xvfb-run -a -s "-screen 0 1024x768x24" mono "$XUNIT" "$1" -noshadow -parallel none 2>&1 | tee "$log" || rc=$?
  local line; line=$(grep -E "Total: [0-9]+" "$log" | tail -1 || true)
  if [ -z "$line" ]; then rm -f "$log"; return 1; fi
  local total errors failed skipped
  total=$(sed -E 's/.*Total: ([0-9]+).*/\1/' <<<"$line")
  errors=$(sed -E 's/.*Errors: ([0-9]+).*/\1/' <<<"$line")
  failed=$(sed -E 's/.*Failed: ([0-9]+).*/\1/' <<<"$line")
  skipped=$(sed -E 's/.*Skipped: ([0-9]+).*/\1/' <<<"$line")
  PASSED=$((PASSED + total - failed - skipped))
  FAILED=$((FAILED + failed + errors))
  SKIPPED=$((SKIPPED + skipped))
  rm -f "$log"
  return $rc
}

run_tests() {
  build
  local rc=0
  run_suite 001_IxroVex/tests/bin/Debug/net48/IxroVex.Tests.dll || rc=1
  run_suite 002_GALBERA/tests/bin/Debug/net48/GALBERA.Tests.dll || rc=1
  echo "$PASSED passed, $FAILED failed, $SKIPPED skipped"
  return $rc
}

# Starts GALBERA in build/run with the GPS receiver stand-in on COM1 and the map site stand-in
# as its HTTP proxy.
start() {
  build_native
  dotnet build -nologo -v q 002_GALBERA/src
  local run=$OUT/run
  mkdir -p "$run"
  export COM1=$run/gps-com1 COREDLL_POWER=${COREDLL_POWER:-/tmp/coredll-power}
  export http_proxy=http://127.0.0.1:${MAP_PORT:-8089}
  stubs/gps-receiver "$COM1" stubs/gps-track.nmea &
  local gps=$!
  stubs/mapserver --port "${MAP_PORT:-8089}" &
  local map=$!
  trap "kill $gps $map 2>/dev/null" EXIT
  cd "$run"
  local exe=$ROOT/002_GALBERA/src/bin/Debug/net48/GALBERA.exe
  if [ -n "${DISPLAY:-}" ]; then mono "$exe"; else xvfb-run -a -s "-screen 0 1024x768x24" mono "$exe"; fi
}

case "${1:-test}" in
  test) run_tests ;;
  build) build ;;
  start) start ;;
  example) build; mono 001_IxroVex/example/bin/Debug/net48/IxroVex.Example.exe "${2:-1234}" "${3:-Hello from the field}" ;;
  *) echo "usage: $0 test|build|start|example" >&2; exit 2 ;;
esac
