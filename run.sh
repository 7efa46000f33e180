#!/bin/bash
# Builds and starts the two parts under Mono on Linux.
#   ./run.sh test              install what is missing, build both parts, run all the tests
#   ./run.sh converter [args]  start the converter (002_FFMPEG) beside its tools
#   ./run.sh installer         start the tools installer (001_download) in an empty folder
set -e
ROOT=$(cd "$(dirname "$0")" && pwd)
OUT=$ROOT/run
# The stand-ins that the starts below run in the background, stopped when this script ends.
STANDINS=""
trap 'kill $STANDINS 2>/dev/null || true' EXIT
APT_PACKAGES="mono-complete xvfb xauth gcc ffmpeg handbrake-cli mediainfo dvdauthor exiv2 zip unzip p7zip-full yt-dlp sox python3 python3-pyftpdlib python3-aiosmtpd xdotool fonts-liberation2"

setup() {
    local missing=""
    for p in $APT_PACKAGES; do dpkg -s "$p" >/dev/null 2>&1 || missing="$missing $p"; done
    if [ -n "$missing" ]; then
        apt-get update -q && DEBIAN_FRONTEND=noninteractive apt-get install -y -q $missing
    fi
}

build() {
    mkdir -p "$OUT/app" "$OUT/tests"
    dotnet build "$ROOT/001_download/src/download.csproj" -nologo -v q -o "$OUT/app"
    dotnet build "$ROOT/002_FFMPEG/src/App.vbproj" -nologo -v q -o "$OUT/app"
    gcc -shared -fPIC -O2 -o "$OUT/winpath.so" "$ROOT/stubs/winpath/winpath.c" -ldl
    gcc -shared -fPIC -O2 -o "$OUT/xthreads.so" "$ROOT/stubs/xthreads/xthreads.c" -ldl
    cp -r "$ROOT/stubs/tools/." "$OUT/app/"
}

build_tests() {
    dotnet build "$ROOT/tests/ConverterTests/ConverterTests.vbproj" -nologo -v q -o "$OUT/tests"
    dotnet build "$ROOT/tests/DownloadTests/DownloadTests.csproj" -nologo -v q -o "$OUT/download-tests"
}

# The tools download site (stand-in, reached through the proxy setting) and the processor name
# that the installer reads from the registry, as the host would hold it.
# The converter's own hosts (the network stand-ins below) are reached directly.
download_site() {
    "$ROOT/stubs/download-site/cpu-registry.sh"
    python3 "$ROOT/stubs/download-site/server.py" 8765 > "$OUT/download-site.log" 2>&1 &
    STANDINS="$STANDINS $!"
    export http_proxy=http://127.0.0.1:8765 no_proxy=127.0.0.1,localhost,ftp.updates.example,downloads.example,smtp.gmail.com
}

# The installer as it is shipped: download.exe with its .config and the libraries it loads its
# resources with, alone in run/installer.
installer_folder() {
    rm -rf "$OUT/installer"; mkdir -p "$OUT/installer"
    cp "$OUT/app/download.exe" "$OUT/app/download.exe.config" "$OUT"/app/System.*.dll "$OUT/installer/"
}

# The stand-in disc (stubs/disc/disc.sh), made once, for the stand-in drive: the folder "D:" beside
# the exe (stubs/tools/cdburner/cdbxpcmd.exe). The converter starts with it in the drive.
disc() {
    [ -d "$OUT/disc" ] || { "$ROOT/stubs/disc/disc.sh" "$OUT/disc.new" && mv "$OUT/disc.new" "$OUT/disc"; }
    export STANDIN_DISC="$OUT/disc"
}

# The code builds its paths with '\': the preload library maps them in the file calls as Windows
# would, and MONO_IOMAP lets Mono's own path handling (Path, VB's FileSystem) read them too.
# xthreads lets the workers' threads draw controls, as Windows does.
use_winpath() {
    export LD_PRELOAD="$OUT/winpath.so $OUT/xthreads.so" MONO_IOMAP=all
    export PATH="$ROOT/stubs/desktop:$PATH" DESKTOP_OPEN_LOG="$OUT/desktop-open.log"
    # The regional settings of the French Windows the code was written for (decimal comma), and
    # its controls' font (stubs/fonts).
    export LANG=fr_FR.UTF-8 FONTCONFIG_FILE="$ROOT/stubs/fonts/fonts.conf"
}

# Network stand-ins (stubs/net): the code's host names point here (/etc/hosts), the stand-in CA is
# trusted, and the FTP, SMTP and web servers listen on 127.0.0.1 until this script ends. The
# desktop (where web videos and updates land) is run/Desktop.
net_servers() {
    grep -qw smtp.gmail.com /etc/hosts || echo "127.0.0.1 ftp.updates.example downloads.example smtp.gmail.com" >> /etc/hosts
    "$ROOT/stubs/net/ca.sh" "$OUT/net"
    export NET_STUBS="$OUT/net" XDG_DESKTOP_DIR="$OUT/Desktop"
    mkdir -p "$XDG_DESKTOP_DIR"; rm -f "$OUT/net/ready"
    /usr/bin/python3 "$ROOT/stubs/net/servers.py" "$OUT/net" "$OUT/app/FFMPEG.exe" > "$OUT/net/servers.log" 2>&1 &
    STANDINS="$STANDINS $!"
    for i in $(seq 100); do [ -f "$OUT/net/ready" ] && return; sleep 0.1; done
    echo "network stand-ins did not start, see $OUT/net/servers.log" >&2
}

# No sound card here: SDL's silent output stands in for it, so ffplay plays at its pace, and ALSA's
# null device (stubs/sound) for the program's own sounds.
no_sound_card() {
    [ -d /dev/snd ] || export SDL_AUDIODRIVER=dummy ALSA_CONFIG_PATH="$ROOT/stubs/sound/asound.conf"
}

# The screen has room for the program's widest window (Montage).
display() {
    if [ -n "$DISPLAY" ]; then "$@"; else xvfb-run -a -s "-screen 0 1920x1200x24" "$@"; fi
}

case "$1" in
    test)
        setup; build; build_tests; installer_folder
        disc; net_servers; download_site; use_winpath; no_sound_card
        status=0
        (cd "$OUT/download-tests" && display mono xunit.console.exe DownloadTests.dll) || status=1
        cd "$OUT/app"
        display mono "$OUT/tests/ConverterTests.exe" || status=1
        exit $status
        ;;
    converter)
        shift
        [ -f "$OUT/app/FFMPEG.exe" ] || { setup; build; }
        disc; [ -d "$OUT/app/D:" ] || cp -r "$OUT/disc" "$OUT/app/D:"
        net_servers; download_site; use_winpath; no_sound_card
        cd "$OUT/app"
        display mono FFMPEG.exe "$@"
        ;;
    installer)
        [ -f "$OUT/app/download.exe" ] || { setup; build; }
        installer_folder
        download_site
        use_winpath
        cd "$OUT/installer"
        display mono download.exe
        ;;
    *)
        sed -n '2,5p' "$0"; exit 2 ;;
esac
