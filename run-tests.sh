#!/bin/bash
# Builds All.sln, then runs each test project's dll (tests/*/bin) with xunit.console under Mono and Xvfb.
# Prints "N passed, N failed" alone on a line; exits non-zero on a build error or any failure.
cd "$(dirname "$0")"
dotnet build All.sln -nologo || { echo "build failed"; exit 1; }
runner=${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48
export MONO_IOMAP=all PATH="$PWD/stubs/explorer:$PATH"
# One Xvfb for all runs, on a free display: steadier than xvfb-run -a started once a dll.
n=90; while [ -e /tmp/.X11-unix/X$n ] || [ -e /tmp/.X$n-lock ]; do n=$((n + 1)); done
Xvfb :$n -screen 0 1280x1024x24 >/dev/null 2>&1 & xvfb=$!
trap 'kill $xvfb 2>/dev/null' EXIT
for i in $(seq 50); do [ -e /tmp/.X11-unix/X$n ] && break; sleep 0.2; done
export DISPLAY=:$n
passed=0 failed=0 rc=0
attr() { grep -o '<assembly [^>]*' "$2" | grep -o " $1=\"[0-9]*\"" | tr -dc 0-9; }
for dll in tests/*/bin/Debug/net48/*.Tests.dll; do
  dir=$(dirname "$dll")
  # Application.StartupPath is the runner's folder: a copy of the runner runs beside the dll and its pandoc.exe.
  cp "$runner"/* "$dir"/
  rm -f "$dir/results.xml"
  timeout 900 mono "$dir/xunit.console.exe" "$dll" -xml "$dir/results.xml" || rc=1
  [ -f "$dir/results.xml" ] || { failed=$((failed + 1)); continue; }
  passed=$((passed + $(attr passed "$dir/results.xml")))
  failed=$((failed + $(attr failed "$dir/results.xml") + $(attr errors "$dir/results.xml")))
done
echo "$passed passed, $failed failed"
[ "$failed" -eq 0 ] && [ "$rc" -eq 0 ] && [ "$passed" -gt 0 ]
