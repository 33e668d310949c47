#!/usr/bin/env bash
# Runs the setup program 113 SQLDBGenerate as the MSI ran it: first what the MSI did before its custom action (the
# registry keys SOFTWARE\ValriVan\Lanmetec, its SMTP key and SOFTWARE\LANMETEC Path; the folder that Mono's empty
# SystemDirectory makes \Lanmetec, i.e. /Lanmetec, with MMInstallTemp holding the database script, built from db/,
# and osql, stubs/osql), then the installer under Mono's installutil, on $DISPLAY or else under Xvfb.
# The registry is the folder MONO_REGISTRY_PATH names, .run/setup-registry by default. Needs `scripts/start.sh deps`
# (MariaDB and its user, the SQL Server stand-in) running.
set -u
cd "$(dirname "$0")/.."
export MONO_IOMAP=all
export MONO_REGISTRY_PATH=${MONO_REGISTRY_PATH:-$PWD/.run/setup-registry}
reg=$MONO_REGISTRY_PATH/LocalMachine/software
[ -f SQLDBGenerate/src/bin/Debug/SQLDBGenerate.dll ] || dotnet build SQLDBGenerate/src/SQLDBGenerate.vbproj -nologo -v q -clp:ErrorsOnly || exit 1
mkdir -p "$reg/valrivan/lanmetec/smtp" "$reg/lanmetec" /Lanmetec/MMInstallTemp /Lanmetec/Temp
printf '<values>\n<value name="Path" type="string">\\Lanmetec\\</value>\n</values>\n' > "$reg/lanmetec/values.xml"
install -m 755 stubs/osql/osql /Lanmetec/MMInstallTemp/osql.exe
# The installer puts the database name given in its dialog in place of "Lanmetec".
{ echo "DROP DATABASE IF EXISTS Lanmetec; CREATE DATABASE Lanmetec CHARACTER SET utf8mb4; USE Lanmetec;"
  cat db/schema.sql db/procs_*.sql db/seed*.sql; } > /Lanmetec/MMInstallTemp/MMDBScript2k5.sql
cp /Lanmetec/MMInstallTemp/MMDBScript2k5.sql /Lanmetec/MMInstallTemp/MMDBScript2k.sql
run=; [ -n "${DISPLAY:-}" ] || run="xvfb-run -a"
$run mono /usr/lib/mono/4.5/installutil.exe SQLDBGenerate/src/bin/Debug/SQLDBGenerate.dll
