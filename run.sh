#!/bin/sh
# Starts a sample program (VBSimple, VBImageProcessing, CSharpLogo, VBLogo or VBPictureInPicture)
# from the folder media/, which this makes first: a short test-pattern clip and a small
# uncompressed TGA logo, under exactly the names that the programs' code gives. On Linux a
# Windows path such as C:\skiing.avi is a plain file name in the current folder.
# The programs run with Mono's config copied to bin/mono.config, where `gdiplus` names the
# stand-in stubs/gdiplus (see the README). Without a program name it only makes the folder.
set -e
root=$(cd "$(dirname "$0")" && pwd)
mkdir -p "$root/media"
cd "$root/media"
if [ ! -f skiing.avi ]; then
  ffmpeg -v error -y -f lavfi -i testsrc=size=320x240:rate=25 -t 10 \
    -vf drawbox=w=48:h=16:color=white:t=fill skiing.avi
  ffmpeg -v error -y -f lavfi -i smptebars=size=96x64 -frames:v 1 -rle 0 logo.tga
  for name in 'C:\skiing.avi' 'c:\skiing.avi' 'c:\\skiing.avi'; do cp skiing.avi "$name"; done
  cp logo.tga 'c:\logo.tga'
fi
sed "/dll=\"gdiplus/s|target=\"[^\"]*\"|target=\"$root/bin/libgdiplus-stub.so\"|" /etc/mono/config > "$root/bin/mono.config"
export MONO_CONFIG="$root/bin/mono.config"
[ -z "$1" ] || exec mono "$root/bin/$1.exe"
