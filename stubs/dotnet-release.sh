#!/bin/sh
# Stand-in for Windows' registry record of the installed .NET Framework.
# Mono has no such record, so gUtils.ValidateDotNetVersion would close the program at start.
# Writes the Release value (528040, the 4.8 level Mono serves) into the Mono machine registry
# folder given by MONO_REGISTRY_PATH.
key="${MONO_REGISTRY_PATH:?set MONO_REGISTRY_PATH}/LocalMachine/software/microsoft/net framework setup/ndp/v4/full"
mkdir -p "$key"
echo '<values><value name="Release" type="int">528040</value></values>' > "$key/values.xml"
