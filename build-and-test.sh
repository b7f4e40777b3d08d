#!/usr/bin/env bash
# Builds every project of the solution, then runs all test assemblies under Mono and Xvfb.
set -euo pipefail
cd "$(dirname "$0")"
dotnet build GCA5.sln -c Release -nologo -v q
# Mono's config with System.Drawing's "gdiplus" mapped to stubs/GdiplusLock, which locks cairo's window surfaces
# (its file says why) and hands every call on to libgdiplus.
lock="$PWD/stubs/GdiplusLock/bin"
mkdir -p "$lock"
gcc -shared -fPIC -o "$lock/libgdipluslock.so" stubs/GdiplusLock/gdipluslock.c -ldl -lpthread -Wl,--no-as-needed -l:libgdiplus.so.0
sed "s|<dllmap dll=\"gdiplus\" target=\"[^\"]*\"|<dllmap dll=\"gdiplus\" target=\"$lock/libgdipluslock.so\"|" /etc/mono/config > "$lock/config"
packages=$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')
# A copy of the runner whose config sets the legacy unhandled-exception policy. When a test domain unloads, Mono may abort
# its timer thread inside a sort, which wraps the abort in another exception; under the default policy that thread's
# unhandled exception makes the unload hang. With the legacy policy the thread just ends.
runner="$PWD/tests/bin/runner"
mkdir -p "$runner"
cp "$packages/xunit.runner.console/2.9.3/tools/net48/"* "$runner"
sed -i 's|<runtime>|<runtime><legacyUnhandledExceptionPolicy enabled="1" />|' "$runner/xunit.console.exe.config"
# A native crash fails the run instead of hanging it: with no-gdb-backtrace Mono prints its crash report and aborts,
# skipping the crash telemetry that forks while the crashed code holds malloc's lock. timeout ends any other hang,
# with KILL for its whole process group (xvfb-run, Xvfb, mono); the trap passes a Ctrl-C on to that group.
MONO_CONFIG="$lock/config" MONO_IOMAP=all MONO_DEBUG="${MONO_DEBUG:+$MONO_DEBUG,}no-gdb-backtrace" \
  timeout -s KILL 20m xvfb-run -a mono "$runner/xunit.console.exe" tests/*/bin/Release/net48/*.Tests.dll -parallel none &
trap 'kill $! 2>/dev/null' INT TERM
wait $!
