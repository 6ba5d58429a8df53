#!/usr/bin/env bash
# Builds UAM, its stand-ins and its tests, then runs every test under Mono in Xvfb.
# Installs the Debian packages it needs when they are missing.
set -u
cd "$(dirname "$0")"
need="sqlite3 mono-devel libmono-system-windows-forms4.0-cil libmono-sqlite4.0-cil libgdiplus xvfb xauth"
missing=$(for p in $need; do dpkg -s "$p" >/dev/null 2>&1 || echo "$p"; done)
if [ -n "$missing" ]; then
  apt-get update -qq && DEBIAN_FRONTEND=noninteractive apt-get install -y -qq --no-install-recommends $missing >/dev/null || exit 1
fi
dotnet build tests/UAM.Tests.vbproj -nologo -v q -clp:ErrorsOnly || exit 1
export MONO_IOMAP=all USERDNSDOMAIN=uam.test USERDOMAIN=UAM TEMP="${TEMP:-/tmp}"
runner="${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
out=$(mktemp)
# A home of its own, so that Mono's file dialogs start without another run's remembered folders.
HOME=$(mktemp -d) xvfb-run -a mono "$runner" tests/bin/Debug/net48/UAM.Tests.dll -noshadow -parallel none | tee "$out"
rc=${PIPESTATUS[0]}
# The plain closing line: N passed, N failed, N skipped.
sed -n 's/.*Total: \([0-9]*\), Errors: \([0-9]*\), Failed: \([0-9]*\), Skipped: \([0-9]*\).*/\1 \2 \3 \4/p' "$out" | tail -1 |
  awk '{ printf "xunit: %d passed, %d failed, %d skipped\n", $1 - $2 - $3 - $4, $2 + $3, $4 }'
rm -f "$out"
exit "$rc"
