#!/bin/sh
# Stand-in for the Windows registry key the installer reads (HKLM\Hardware\Description\System\
# CentralProcessor\0, value Identifier), written into Mono's registry store as Windows would hold
# it for this machine's processor, e.g. "Intel64 Family 6 Model 85 Stepping 7" or
# "x86 Family 6 Model 15 Stepping 11".
# Usage: cpu-registry.sh [STORE]  (STORE defaults to $MONO_REGISTRY_PATH, else /etc/mono/registry)
store=${1:-${MONO_REGISTRY_PATH:-/etc/mono/registry}}
field() { LC_ALL=C lscpu | sed -n "s/^$1: *//p" | head -n 1; }
case $(uname -m) in
  x86_64) [ "$(field 'Vendor ID')" = GenuineIntel ] && arch=Intel64 || arch=AMD64 ;;
  i?86) arch=x86 ;;
  *) arch=$(uname -m) ;;
esac
dir=$store/LocalMachine/hardware/description/system/centralprocessor/0
mkdir -p "$dir"
cat > "$dir/values.xml" <<XML
<values>
<value name="Identifier"
type="string">$arch Family $(field 'CPU family') Model $(field 'Model') Stepping $(field 'Stepping')</value>
</values>
XML
