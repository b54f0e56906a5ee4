#!/bin/sh
# Wraps a text into a Win32 .res file for the build (App.vbproj's Win32Resource): the empty 32-byte entry that
# opens every .res file, then one entry of type 101, name 101, memory flags 0x30, language 0, holding the text
# padded to a multiple of 4 bytes. Usage: strings-res.sh TEXT RES
set -e
n=$(wc -c < "$1")
le32() { for s in 0 8 16 24; do printf "\\$(printf %03o $(( ($1 >> s) & 255 )))"; done; }
{
  printf '\0\0\0\0\040\0\0\0\377\377\0\0\377\377\0\0\0\0\0\0\0\0\0\0\0\0\0\0\0\0\0\0'
  le32 "$n"
  printf '\040\0\0\0\377\377\145\0\377\377\145\0\0\0\0\0\060\0\0\0\0\0\0\0\0\0\0\0'
  cat "$1"
  head -c $(( (4 - n % 4) % 4 )) /dev/zero
} > "$2"
