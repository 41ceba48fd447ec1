#!/usr/bin/env bash
# Starts a program under Mono after `dotnet build`:
#   ./run.sh menu                               the menu program (スキャナ保存ヘルパー)
#   ./run.sh scan CAMERA RESOLUTION FOLDER      the scan program, as the menu starts it
#   ./run.sh initlog                            the event-log set-up tool
# It lays the built programs out in run/ (copying only what the build changed), where the menu's
# relative names Tools\DocumentScanForm.exe and Tools\<InitLog>.exe resolve under Mono, keeps the
# event log in run/eventlog, and puts the camera stand-in (stubs/camera) in front of /dev/video0
# with the picture STUB_CAMERA_JPEG names (default: stubs/camera/sample.jpg; empty: no camera).
set -e
root=$(cd "$(dirname "$0")" && pwd)
run=$root/run
initlog=スキャナ保存ヘルパーイベントログ初期設定.exe
mkdir -p "$run/Tools" "$run/eventlog"
cp -ru "$root/005_Resources/src/bin/Debug/net48/." "$run/"
cp -ru "$root/002_DocumentScanForm/src/bin/Debug/net48/." "$run/Tools/"
cp -u "$root/003_InitLog/src/bin/Debug/net48/$initlog" "$run/Tools/"
# The menu's File.Exists maps no relative path and looks for files named exactly Tools\X.exe. Mono
# starts such a name only when the executable Tools/X.exe exists too, then runs the flat file and
# reads the flat Tools\X.exe.config; the camera stand-in, preloaded, is found by its soname.
for f in DocumentScanForm.exe DocumentScanForm.exe.config "$initlog"; do
  chmod +x "$run/Tools/$f"; cp -u "$run/Tools/$f" "$run/Tools\\$f"
done
export MONO_IOMAP=all MONO_EVENTLOG_TYPE="local:$run/eventlog" LD_PRELOAD="$run/Tools/libgcicamera.so"
export STUB_CAMERA_JPEG="${STUB_CAMERA_JPEG-$root/stubs/camera/sample.jpg}"
cd "$run"
case "$1" in
  menu) exec mono App.exe ;;
  scan) shift; exec mono Tools/DocumentScanForm.exe "$@" ;;
  initlog) exec mono "Tools/$initlog" ;;
  *) echo "usage: $0 menu | scan CAMERA RESOLUTION FOLDER | initlog" >&2; exit 2 ;;
esac
