#!/usr/bin/env bash
# Starts the label print station with its stand-ins on this machine: the Core stand-in
# (stubs/CoreServer) and the printer stand-in (a netcat listener on 127.0.0.1:9100 that appends
# every label it receives to stubs/printed-labels.txt), writes a settings file for this machine
# when there is none or it still names the default addresses, which are not on this machine
# (listener and printer at 127.0.0.1, access code 1234), and starts the
# program under Mono, on the caller's display or, without one, under xvfb-run.
set -u
cd "$(dirname "$0")/.."
export MONO_IOMAP=all
dotnet build AlderexLabelPrint.sln -v q -nologo >/dev/null || exit 1

mono stubs/CoreServer/bin/Debug/net48/CoreServer.exe > stubs/core-stand-in.log 2>&1 &
core=$!
nc -lk 127.0.0.1 9100 >> stubs/printed-labels.txt &
printer=$!
trap 'kill $core $printer 2>/dev/null' EXIT

settings=/usr/share/RenroVo.Alderex.LabelPrint/appconfig.Josn
if [ ! -f "$settings" ] || grep -qE '172\.16\.0\.5|192\.168\.10\.200' "$settings"; then
  mkdir -p "$(dirname "$settings")"
  # The access code 1234, stored as the Security page stores it (HMAC-SHA256 keyed "xx", Base64).
  code=$(printf %s 1234 | openssl dgst -sha256 -hmac xx -binary | base64)
  cat > "$settings" <<XML
<?xml version="1.0"?>
<configuration>
  <configSections>
    <section name="AppConfig" requirePermission="false" type="System.Configuration.NameValueSectionHandler,System,Version=1.0.3300.0, Culture=neutral, PublicKeyToken=b77a5c561934e089" />
  </configSections>
  <AppConfig>
    <add key="InstalledResourceCode" value="$code" />
    <add key="CoreEndPointName" value="netTcp_CoreMain" />
    <add key="PrinterIPAddress" value="127.0.0.1" />
    <add key="ListenerIPAddress" value="127.0.0.1" />
    <add key="ListenerPort" value="51998" />
    <add key="VerboseLoggingEnabled" value="True" />
  </AppConfig>
</configuration>
XML
fi

program=001_RenroVoAlderexLabelPrint/src/bin/Debug/net48/RenroVoAlderexLabelPrint.exe
if [ -n "${DISPLAY:-}" ]; then
  mono "$program"
else
  xvfb-run -a mono "$program"
fi
