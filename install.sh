#!/usr/bin/env bash
# Installs the Debian packages that building, testing and running BelviRix need, and the
# Shift-JIS Japanese locale. Safe to run again.
set -euo pipefail
packages=(mono-runtime mono-devel libmono-system-windows-forms4.0-cil libmono-i18n-cjk4.0-cil
  libmono-system-security4.0-cil libmono-system-xml-linq4.0-cil locales xvfb xauth x11-utils
  fonts-ipafont-gothic xdg-utils cups printer-driver-cups-pdf poppler-utils openssl gcc)
missing=()
for p in "${packages[@]}"; do
  dpkg-query -W -f='${Status}' "$p" 2>/dev/null | grep -q "install ok installed" || missing+=("$p")
done
if [ ${#missing[@]} -gt 0 ]; then
  apt-get update -q
  DEBIAN_FRONTEND=noninteractive apt-get install -y -q "${missing[@]}"
fi
# Japanese Windows reads and writes ANSI text in code page 932; this locale makes
# Encoding.Default Shift-JIS under Mono. localedef exits 1 with a warning but makes the locale.
if ! locale -a 2>/dev/null | grep -qi '^ja_JP\.sjis$'; then
  localedef -f SHIFT_JIS -i ja_JP ja_JP.SJIS || locale -a | grep -qi '^ja_JP\.sjis$'
fi
# cups-pdf makes its PDF with Ghostscript, whose pdfwrite merges fonts of one name; Mono's printing
# names every font chunk alike. Each font keeps the unique name it is defined under, so all the
# printed text reads back (pdftotext).
sed -i '/^GSCall /d' /etc/cups/cups-pdf.conf
echo 'GSCall %s -q -dCompatibilityLevel=%s -dNOPAUSE -dBATCH -dSAFER -sDEVICE=pdfwrite -sOutputFile="%s" -dAutoRotatePages=/PageByPage -dAutoFilterColorImages=false -dColorImageFilter=/FlateEncode -dPDFSETTINGS=/prepress -c "/definefont { dup /FontType get 42 eq { dup /FontName 3 index put } if //definefont } bind def" -f %s' >> /etc/cups/cups-pdf.conf
