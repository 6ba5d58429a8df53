#!/usr/bin/env bash
# Builds UAM and starts it under Mono, in Xvfb where no display is set.
cd "$(dirname "$0")"
dotnet build src/UAM.vbproj -nologo -v q || exit 1
export MONO_IOMAP=all USERDNSDOMAIN="${USERDNSDOMAIN:-uam.test}" USERDOMAIN="${USERDOMAIN:-UAM}" USERNAME="${USERNAME:-$(id -un)}" TEMP="${TEMP:-/tmp}"
if [ -z "${DISPLAY:-}" ]; then exec xvfb-run -a mono src/bin/Debug/net48/UAM.exe; fi
exec mono src/bin/Debug/net48/UAM.exe
