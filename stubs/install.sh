#!/bin/sh
# Stand-in for the program's installer, which is not part of this repository. It creates the
# registry key HKLM\Software\ONSNPTBJD that CheckLicense looks for, as a fresh installation
# leaves it: Val1 = 0 (no site licence) and Val3 = 9999 (no installation number yet). Under
# Mono that key is the file below; writing it needs root. It makes no licence key or file: the
# program then runs unlicensed, limited to three parts, and offers a purchase at each start.
set -e
key=/etc/mono/registry/LocalMachine/software/onsnptbjd
mkdir -p "$key"
cat > "$key/values.xml" <<'XML'
<values>
<value name="Val1"
type="int">0</value>
<value name="Val3"
type="int">9999</value>
</values>
XML
echo "NMR Mosaic installed: $key/values.xml"
