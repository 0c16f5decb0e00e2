#!/bin/sh
# Installed as install/Windows/<name>.exe for the Windows programs the parts start by bare name (explorer,
# regedit, cmd): Mono finds a managed program on the PATH but cannot start it by that name, so this script,
# found on the PATH, starts the stand-in install/Windows/bin/<name>.exe.
exec mono "$(dirname "$0")/bin/$(basename "$0")" "$@"
