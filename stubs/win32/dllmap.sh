#!/bin/sh
# Maps "user32.dll" to the stand-in libuser32.so in the configuration file of one assembly ($1: X.exe.config
# or X.dll.config beside it); Mono would take "user32.dll" for its own libMonoSupportW, which lacks these functions.
[ -f "$1" ] || printf '<?xml version="1.0" encoding="utf-8"?>\n<configuration>\n</configuration>\n' > "$1"
grep -q 'libuser32.so' "$1" || sed -i 's#</configuration>#  <dllmap dll="i:user32.dll" target="libuser32.so" />\n</configuration>#' "$1"
