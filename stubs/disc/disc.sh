#!/bin/sh
# Stand-in for a disc to lay in the stand-in drive (see stubs/tools/cdburner/cdbxpcmd.exe): makes in
# folder $1 a DVD-Video (VIDEO_TS authored by Debian's dvdauthor from a 12 s PAL clip made with ffmpeg;
# HandBrake skips titles under 10 s) and two CD audio tracks (Track01.wav, Track02.wav: 44.1 kHz,
# 16 bit, stereo, made with sox), which the cdda2wav stand-in reads.
set -e
rm -rf "$1"; mkdir -p "$1"; cd "$1"
ffmpeg -v error -y -f lavfi -i testsrc=duration=12:size=352x288:rate=25 -f lavfi -i sine=duration=12 \
  -target pal-dvd -s 352x288 -b:v 200k -maxrate 200k -b:a 64k title.mpg
printf '<dvdauthor format="pal"><vmgm/><titleset><titles><pgc><vob file="title.mpg"/></pgc></titles></titleset></dvdauthor>' > dvd.xml
dvdauthor -o . -x dvd.xml 2>/dev/null
rm title.mpg dvd.xml
sox -n -r 44100 -b 16 -c 2 Track01.wav synth 1 sine 440
sox -n -r 44100 -b 16 -c 2 Track02.wav synth 2 sine 660
