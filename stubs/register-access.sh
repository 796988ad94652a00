#!/usr/bin/env bash
# Registers the Access stand-in the way an Access 2013 install would, in Mono's file registry under the folder given
# (the folder MONO_REGISTRY_PATH points at): the ProgID Access.Application.15, and the .accdb association whose open
# command is the stand-in's MSACCESS.exe (file version 15). Usage: bash stubs/register-access.sh <registry folder>
set -eu
reg=$1
exe="$(cd "$(dirname "$0")/AccessHost/bin/Debug/net48" && pwd)/MSACCESS.exe"
value() { mkdir -p "$reg/ClassesRoot/$1"; printf '<values>\n<value name=""\ntype="string">%s</value>\n</values>\n' "$2" > "$reg/ClassesRoot/$1/values.xml"; }
value .accdb Access.Application.15
value access.application.15 "Microsoft Access Database"
value access.application.15/shell/open/command "$exe \"%1\""
