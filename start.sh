#!/bin/bash
# Starts the updater or the launcher: bash start.sh updater|launcher
# Builds everything, prepares run/install (the game one revision behind, a launcher older than the
# server's, one support file missing and one changed) and run/www (the stand-in servers' files),
# starts the stand-in server as the HTTP proxy and the program under Mono (on Xvfb when no DISPLAY).
# Tries: BAD_SUPPORT=1 (a support name outside the folder), NEW_UPDATER=1 (the mirror has a newer
# updater), UNLISTED=1 (a game file not in the revision list), NO_NOTES=1 (no notes file),
# PATCH_EXIT_CODE=n (the patch installer's exit code).
set -e
cd "$(dirname "$0")"
dotnet build Launchers.slnx -c Release -v q -nologo >/dev/null
out() { echo "$1/bin/Release/net48"; }
run=$PWD/run; inst=$run/install; www=$run/www; game=$inst/mortalonline/UnrealEngine3/Binaries/Win32
rm -rf "$run"; mkdir -p "$inst" "$game" "$inst/mortalonline/UnrealEngine3/NowGame/Config"
cp -r "$(out MortalOnlineLauncher/src)"/. "$(out MOLauncher/src)"/. "$inst"
cp "$(out stubs/NowGame)/NowGame.exe" "$game/"
python3 - "$inst" "$www" "$(out stubs/PatchInstaller)/PatchInstaller.exe" <<'PY'
import gzip, hashlib, os, shutil, sys
inst, www, installer = sys.argv[1:]
env = os.environ.get
md5 = lambda b: hashlib.md5(b).hexdigest().upper()
read = lambda p: open(p, "rb").read()
def put(path, data):
    os.makedirs(os.path.dirname(path), exist_ok=True)
    open(path, "wb").write(data if isinstance(data, bytes) else data.encode())
files, patch = www + "/files.launcherfiles.example", www + "/www.gamepatch.example"
launcher, updater = inst + "/Mortal Online Launcher.exe", inst + "/updater.exe"
# Updater's server: the current launcher and the support files; the install gets an older launcher.
put(files + "/launcher.exe", read(launcher))
put(www + "/www.launcherfiles.example/patchhash.txt", md5(read(launcher)))
support = ["MonoTorrent.dll", "TaskbarLib.dll"]
for name in support: put(files + "/support/" + name, read(inst + "/" + name))
lines = [n + "," + md5(read(inst + "/" + n)) for n in support]
if env("BAD_SUPPORT"): lines.insert(0, "../outside.dll," + lines[0].split(",")[1])
put(www + "/www.launcherfiles.example/supporthash.txt", "\n".join(lines))
os.remove(inst + "/MonoTorrent.dll")
put(inst + "/TaskbarLib.dll", read(inst + "/TaskbarLib.dll") + b"\0")
put(launcher, read(launcher) + b"\0")
# Launcher's server: hashes, the updater mirror, notes, revisions, the patch torrent and its seed.
put(patch + "/patchhash.txt", md5(read(files + "/launcher.exe")))
new_updater = read(updater) + (b"\0" if env("NEW_UPDATER") else b"")
put(www + "/mirror.gamepatch.example/updater.exe", new_updater)
put(patch + "/updaterhash.txt", md5(new_updater))
if not env("NO_NOTES"):
    rtf = r"{\rtf1\ansi\deff0{\fonttbl{\f0 Arial;}}\f0\fs20 Patch 102\par - Stand-in notes from the stand-in server.\par }"
    put(patch + "/launchernotes.mof", gzip.compress(rtf.encode()) + b"\0")
nowgame = inst + "/mortalonline/UnrealEngine3/Binaries/Win32/NowGame.exe"
base = read(nowgame)
put(patch + "/revisions.txt", "\n".join([md5(base + b"revision\n") + ",102", md5(base) + ",101"]))
if env("UNLISTED"): put(nowgame, base + b"unlisted\n")
payload = read(installer) + b"\0" * 2000000
put(patch + "/seed/mopatch101.exe", payload)
pieces = b"".join(hashlib.sha1(payload[i:i + 262144]).digest() for i in range(0, len(payload), 262144))
info = b"d6:lengthi%de4:name14:mopatch101.exe12:piece lengthi262144e6:pieces%d:" % (len(payload), len(pieces)) + pieces + b"e"
announce = b"http://www.gamepatch.example/announce"
put(patch + "/patches/mopatch101.torrent", b"d8:announce%d:%s4:info%se" % (len(announce), announce, info))
put(patch + "/webseeds.txt", "http://www.gamepatch.example/seed/")
PY
python3 stubs/server.py "$www" --port 8080 --rate "${RATE:-400000}" & server=$!
trap 'kill $server 2>/dev/null; [ -n "$xvfb" ] && kill $xvfb' EXIT
if [ -z "$DISPLAY" ]; then Xvfb :99 -screen 0 1024x768x24 & xvfb=$!; export DISPLAY=:99; fi
sleep 1
export MONO_IOMAP=all http_proxy=http://127.0.0.1:8080 no_proxy=
cd "$inst"
if [ "$1" = updater ]; then mono updater.exe; else mono "Mortal Online Launcher.exe"; fi
# The updater starts the launcher and the launcher the updater or the game: wait for them all.
while pgrep -f "updater.exe|Mortal Online Launcher.exe|NowGame.exe" >/dev/null; do sleep 1; done
