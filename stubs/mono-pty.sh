#!/bin/bash
# Writes stubs/mono-pty.config, a copy of Mono's config that lets SerialPort open a pty (Mono's
# SerialPort fails on a pty when it sets RTS; mapping set_signal to getpid lets it pass), and
# prints its path. Both the program and the instrument stand-in run with MONO_CONFIG set to it.
CONFIG=$(cd "$(dirname "$0")" && pwd)/mono-pty.config
# The entry goes first, ahead of the system's own MonoPosixHelper map.
sed 's|<configuration>|&\n\t<dllmap dll="MonoPosixHelper"><dllentry dll="libc.so.6" name="set_signal" target="getpid"/></dllmap>|' /etc/mono/config > "$CONFIG"
echo "$CONFIG"
