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

cd "$DATOS"
if [ -z "$DISPLAY" ]; then
    exec xvfb-run -a -s "-screen 0 1280x1024x24" mono "$PROGRAMA/ZenroRel2026.exe" "$@"
fi
exec mono "$PROGRAMA/ZenroRel2026.exe" "$@"
