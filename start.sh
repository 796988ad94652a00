#!/usr/bin/env bash
# Starts the program as a user would: builds it, registers the Access stand-in in Mono's file registry under
# .registry/app (never /etc), serves the stand-in update site on localhost, and runs the program under Xvfb.
set -eu
cd "$(dirname "$0")"
dotnet build Zalrovan.Mos.sln -nologo -v q -clp:ErrorsOnly
bash stubs/register-access.sh "$PWD/.registry/app"
# The print preview needs a printer queue: where Debian's cups and printer-driver-cups-pdf are installed, a PDF queue.
# Its PPD is a copy whose B5 (JIS) is 516.5x729 points: Mono lists that as PaperKind.B5 (RawKind 13) and the stock
# 518x727 as a custom size, and tasks 1_35 and 3_28 look B5 up by RawKind in the default printer's list.
if command -v lpadmin >/dev/null && [ -f /usr/share/ppd/cups-pdf/CUPS-PDF_opt.ppd ]; then
  pgrep -x cupsd >/dev/null || cupsd
  sed 's|^\*PaperDimension JISB5/B5 (JIS): "518 727"|*PaperDimension JISB5/B5 (JIS): "516.5 729"|' \
    /usr/share/ppd/cups-pdf/CUPS-PDF_opt.ppd >.registry/CUPS-PDF_opt.ppd
  lpadmin -p PDF -v cups-pdf:/ -E -P .registry/CUPS-PDF_opt.ppd && lpadmin -d PDF
fi
site=$(bash stubs/UpdateSite/serve.sh)
trap 'kill $site' EXIT
MONO_IOMAP=all MONO_REGISTRY_PATH="$PWD/.registry/app" xvfb-run -a -s "-screen 0 1280x900x24" \
  mono 002_ZalrovanMosAccess2013/src/bin/Debug/net48/Zalrovan.Mos.Access2013.exe "$@"
