# Sourced by tests/run and the README's start commands: the Mono settings that shared/NOTES.md describes.
# MONO_CONFIG: a copy of Mono's config that lets SerialPort open a pseudo-terminal (no modem ioctls).
export MONO_IOMAP=all
export MONO_CONFIG="${TMPDIR:-/tmp}/zalmeno-mono.config"
sed 's|<dllmap dll="MonoPosixHelper"|<dllmap dll="MonoPosixHelper" os="!windows"><dllentry dll="libc.so.6" name="set_signal" target="abs"/></dllmap>\n&|' /etc/mono/config > "$MONO_CONFIG"
XUNIT="${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe"
