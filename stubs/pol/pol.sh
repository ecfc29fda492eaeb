#!/usr/bin/env bash
# Starts the stand-in game client on an inventory file, as a process named pol, and prints its id.
# The build comes first: Mono keeps the first name that it sees for a process id.
set -e
here=$(cd "$(dirname "$0")" && pwd)
dotnet build "$here/pol.vbproj" -nologo -v q >&2
# A copy of the mono binary gives the process its name; a copy over a running one would fail.
[ -e "$here/bin/pol" ] || cp "$(readlink -f "$(command -v mono)")" "$here/bin/pol"
"$here/bin/pol" "$here/bin/Debug/net48/pol.exe" "$1" >&2 </dev/null &
echo $!
