#!/bin/bash
# Puts the stand-ins in place in the application folder (app/, after the build): the encoding tools in ffmpeg/ and
# mplayer/ where mdlPublic.checkForFfmpeg looks for them, and the web stand-in's content in app/www, with the video
# site's clips and thumbnails made by ffmpeg.
stubs="$(cd "$(dirname "$0")" && pwd)"
app="${1:-$stubs/../app}"
mkdir -p "$app/ffmpeg" "$app/mplayer" "$app/www"
cp -p "$stubs/tools/ffmpeg.exe" "$app/ffmpeg/"
cp -p "$stubs/tools/mplayer.exe" "$stubs/tools/mencoder.exe" "$stubs/tools/xvidcore.dll" "$app/mplayer/"
cp -r "$stubs/www/." "$app/www/"
site="$app/www/videos.example"
mkdir -p "$site/clips" "$site/thumbs"
for clip in sunset harbour forest rain city cat night holiday lake snow train boat; do
    [ -s "$site/clips/$clip.flv" ] && continue
    hue=$(( $(echo -n "$clip" | cksum | cut -d' ' -f1) % 360 ))
    ffmpeg -nostdin -v error -y -f lavfi -i "testsrc=duration=2:size=160x120:rate=15,hue=h=$hue" -f lavfi -i "sine=frequency=440:duration=2" \
        -shortest -c:v flv1 -c:a mp3 -ar 22050 "$site/clips/$clip.flv"
    ffmpeg -nostdin -v error -y -i "$site/clips/$clip.flv" -frames:v 1 -s 120x90 "$site/thumbs/$clip.png"
done
