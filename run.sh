#!/usr/bin/env bash
# Instant Cleaner Pro under Mono: `./run.sh test` builds everything and runs the tests,
# `./run.sh start [options]` builds and starts the program (options pass through: /BACKGROUND,
# /SHRED <files>, /FA, /-FA, /SW, /-SW). Both run inside a sandbox that stands in for Windows'
# folders and registry (ICP_SANDBOX, default .sandbox beside this script).
set -eo pipefail
here=$(cd "$(dirname "$0")" && pwd)
cmd=${1:-start}
shift || true
config=${ICP_CONFIGURATION:-Debug}
bin=$here/003_InstantCleanerPro/src/bin/$config
packages=${NUGET_PACKAGES:-$HOME/.nuget/packages}

dotnet build "$here/tests/InstantCleanerPro.Tests.vbproj" -c "$config" -nologo -v q -clp:ErrorsOnly

sandbox=${ICP_SANDBOX:-$here/.sandbox}
# The tests begin on a new machine: a fresh sandbox, so the trial starts with all its days and cleans.
[ "$cmd" = test ] && rm -rf "$sandbox/test" && sandbox=$sandbox/test
mkdir -p "$sandbox"/{home,ProgramData,registry,AppData/Roaming,AppData/Local,Windows/Temp,Temp,UrlCache,Credentials,PStore,Outlook,OpenWindows,updates,bin}
sandbox=$(cd "$sandbox" && pwd)
# Windows' regedit, which /FA and /-FA run to import their .reg file: the stand-in stubs/regedit.
printf '#!/bin/sh\nexec mono "%s/regedit.exe" "$@"\n' "$bin" >"$sandbox/bin/regedit" && chmod +x "$sandbox/bin/regedit"
export PATH=$sandbox/bin:$PATH
# Mono's COM interop calls ole32 from mscorlib, where dllmap does not reach: the stand-in is found by name.
export LD_LIBRARY_PATH=$bin${LD_LIBRARY_PATH:+:$LD_LIBRARY_PATH}
export MONO_IOMAP=all HOME=$sandbox/home XDG_DATA_HOME=$sandbox/home/.local/share MONO_REGISTRY_PATH=$sandbox/registry
export APPDATA=$sandbox/AppData/Roaming LOCALAPPDATA=$sandbox/AppData/Local WINDIR=$sandbox/Windows
export AppData=$APPDATA LocalAppData=$LOCALAPPDATA WinDir=$WINDIR
export PROGRAMDATA=$sandbox/ProgramData ProgramData=$sandbox/ProgramData
export ICP_URLCACHE=$sandbox/UrlCache ICP_CREDENTIALS=$sandbox/Credentials ICP_PSTORE=$sandbox/PStore
export ICP_OUTLOOK_STORES=$sandbox/Outlook ICP_SHUTDOWN_LOG=$sandbox/shutdown.log ICP_WINDOWS=$sandbox/OpenWindows
export ICP_UPDATE_PORT=${ICP_UPDATE_PORT:-8731}
export http_proxy=http://127.0.0.1:$ICP_UPDATE_PORT

# The registry keys Windows always has.
csharp -e 'foreach (var k in new[] { @"Software\Microsoft\Windows\CurrentVersion\Run" }) Microsoft.Win32.Registry.CurrentUser.CreateSubKey(k).Close();
foreach (var k in new[] { @"Software\Microsoft\Windows\CurrentVersion\Run", @"SYSTEM\CurrentControlSet\Control\Session Manager\Memory Management" }) Microsoft.Win32.Registry.LocalMachine.CreateSubKey(k).Close();' >/dev/null

# xvfb-run keeps its own files in the real temp folder, which a Temp clean must not erase.
xrun=()
[ -n "$DISPLAY" ] || xrun=(xvfb-run -a -s "-screen 0 1280x1024x24")
xrun+=(env TEMP=$sandbox/Temp TMP=$sandbox/Temp TMPDIR=$sandbox/Temp)

if [ "$cmd" = test ]; then
  cd "$bin"
  set +e
  "${xrun[@]}" mono "$packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe" InstantCleanerPro.Tests.dll -noshadow -noappdomain "$@" | tee "$sandbox/test.log"
  rc=${PIPESTATUS[0]}
  sed -n 's/.*Total: \([0-9]*\), Errors: \([0-9]*\), Failed: \([0-9]*\), Skipped: \([0-9]*\).*/\1 \2 \3 \4/p' "$sandbox/test.log" | tail -1 |
    while read -r total errors failed skipped; do echo "$((total - failed - skipped)) passed, $((failed + errors)) failed, $skipped skipped"; done
  exit $rc
fi

mono "$bin/UpdateServer.exe" "$sandbox/updates" "$ICP_UPDATE_PORT" &
server=$!
trap 'kill $server 2>/dev/null' EXIT
"${xrun[@]}" mono "$bin/InstantCleanerPro.exe" "$@"
