#!/usr/bin/env bash
# Self-test of the stand-in therapy device: starts each device of devices/ with run-device.sh on
# its own port and runs selftest/StandInSelfTest.exe against it (the program's side of the line).
# Prints "N passed, N failed" per device and in total; exits non-zero on any failure.
set -uo pipefail
HERE="$(cd "$(dirname "${BASH_SOURCE[0]}")" && pwd)"
BASE="${STANDIN_WORK:-/tmp/obdera-standin}"
mkdir -p "$BASE"
dotnet build "$HERE/selftest/StandInSelfTest.vbproj" -nologo -v q -clp:NoSummary \
    -p:BaseIntermediateOutputPath="$BASE/selftest/obj/" -o "$BASE/selftest/bin" >"$BASE/selftest-build.log" 2>&1 \
    || { cat "$BASE/selftest-build.log"; exit 1; }
TEST="$BASE/selftest/bin/StandInSelfTest.exe"
total_pass=0; total_fail=0
run() {
    local device="$1" port="$2"; shift 2
    local out
    out="$("$HERE/run-device.sh" "$device" --port "$port" --quiet -- mono "$TEST" "$port" "$@" 2>&1)"
    echo "== $device"
    echo "$out" | grep -E "^(FAIL|PASS)"
    local line p f
    line="$(echo "$out" | grep -E "^[0-9]+ passed, [0-9]+ failed$" | tail -n 1)"
    if [ -z "$line" ]; then echo "$out"; p=0; f=1; else p="${line%% passed*}"; f="${line#*, }"; f="${f%% failed}"; fi
    total_pass=$((total_pass + p)); total_fail=$((total_fail + f))
}
run autotrend /dev/ttyUSB29 rci 165 61,52,52 0
run vett2 /dev/ttyUSB28 rci 198 61,52,64,21 0
run monolevel /dev/ttyUSB27 ci
echo "$total_pass passed, $total_fail failed"
[ "$total_fail" = 0 ]
