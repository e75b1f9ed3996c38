#!/bin/sh
# Stand-in for a Windows screen saver (.scr): each NAME.scr links here and takes Windows' screen
# saver options, handing the drawing to the xscreensaver hack NAME from xscreensaver-data.
name=$(basename "$0" .scr)
hack=/usr/libexec/xscreensaver/$name
case "$1" in
    /p|/P) exec "$hack" --window-id "$2" ;;
    /s|/S) exec "$hack" --root ;;
    /c*|/C*) exec xmessage -center "$name: this screen saver has no options that you can set." ;;
esac
