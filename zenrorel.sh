#!/bin/bash
# Starts ZenroRel under Mono. The first run does what the Windows installer did: it creates the
# installation key HKLM\SOFTWARE\DalraVia\ZenroRel_2026 (and its Wow6432Node copy) in Mono's
# registry, kept in the data folder. ZENROREL_DATOS chooses the data folder.
set -e
RAIZ="$(cd "$(dirname "$0")" && pwd)"
PROGRAMA="$RAIZ/src/bin/Debug/net48"
DATOS="$(mkdir -p "${ZENROREL_DATOS:-$HOME/ZenroRel}" && cd "${ZENROREL_DATOS:-$HOME/ZenroRel}" && pwd)"
[ -f "$PROGRAMA/ZenroRel2026.exe" ] || dotnet build "$RAIZ/src" -v q -nologo

export MONO_REGISTRY_PATH="$DATOS/registro" MONO_IOMAP=all LANG=es_MX.UTF-8
# The CFDI XML files that the SAT stand-ins (stubs/SAT_*.vb) take as the SAT's records
mkdir -p "$DATOS/SAT_Registros"

# The code joins names to these folders with backslashes: they are written the same way, ending in "\".
ubic() { printf '%s\\' "${1//\//\\}"; }
for CLAVE in software/dalravia/zenrorel_2026 software/wow6432node/dalravia/zenrorel_2026; do
    VALORES="$MONO_REGISTRY_PATH/LocalMachine/$CLAVE/values.xml"
    [ -f "$VALORES" ] && continue
    mkdir -p "$(dirname "$VALORES")"
    cat > "$VALORES" <<XML
<values>
<value name="Ubicacion"
type="string">$(ubic "$PROGRAMA")</value>
<value name="DB_Ubicacion"
type="string">$(ubic "$DATOS")</value>
<value name="TipoSeguridad"
type="string">MONOUSUARIO</value>
</values>
XML
done

# The services the program calls are pointed at this machine: the licence stand-in (stubs/Licencias,
# it always refuses) and a local SMTP server that keeps what it receives in <data folder>/correo.log.
LICENCIAS="$RAIZ/stubs/Licencias/bin/Licencias.exe"
[ -f "$LICENCIAS" ] || dotnet build "$RAIZ/stubs/Licencias/Licencias.vbproj" -v q -nologo -o "$RAIZ/stubs/Licencias/bin"
CONFIG="$PROGRAMA/ZenroRel2026.exe.config"
grep -q 'name="Licencias_Servidor"' "$CONFIG" || sed -i 's#</ZenroRel.My.MySettings>#<setting name="Licencias_Servidor" serializeAs="String"><value>127.0.0.1:8471/</value></setting><setting name="Correo_Servidor" serializeAs="String"><value>127.0.0.1</value></setting><setting name="Correo_Puerto" serializeAs="String"><value>2525</value></setting><setting name="Correo_SSL" serializeAs="String"><value>False</value></setting></ZenroRel.My.MySettings>#' "$CONFIG"
mono "$LICENCIAS" 8471 >> "$DATOS/licencias.log" 2>&1 &
python3 -u -m smtpd -n -c DebuggingServer 127.0.0.1:2525 >> "$DATOS/correo.log" 2>&1 &
trap 'kill $(jobs -p) 2>/dev/null || true' EXIT

cd "$DATOS"
if [ -z "$DISPLAY" ]; then
    xvfb-run -a -s "-screen 0 1280x1024x24" mono "$PROGRAMA/ZenroRel2026.exe" "$@"
else
    mono "$PROGRAMA/ZenroRel2026.exe" "$@"
fi
