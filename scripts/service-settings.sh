#!/usr/bin/env bash
# Writes the registry values that the service (126) reads into Mono's file registry (the folder that
# MONO_REGISTRY_PATH names, .run/registry by default), pointing at this machine: the SQL Server stand-in on
# 127.0.0.1:1433, the SMTP stand-in on 127.0.0.1:2525, a mail folder under .run/. Loaded by start.sh; runs alone too.
cd "$(dirname "${BASH_SOURCE[0]}")/.."
export MONO_REGISTRY_PATH=${MONO_REGISTRY_PATH:-$PWD/.run/registry}

# reg_key 'Key\Path' NAME=VALUE ...: one key's string values (Mono keeps key names in lower case).
reg_key() {
  local dir kv
  dir="$MONO_REGISTRY_PATH/LocalMachine/$(echo "$1" | tr 'A-Z\\' 'a-z/')"; shift
  mkdir -p "$dir"
  { echo "<values>"
    for kv in "$@"; do echo "<value name=\"${kv%%=*}\" type=\"string\">${kv#*=}</value>"; done
    echo "</values>"; } > "$dir/values.xml"
}

mkdir -p .run/mail /Lanmetec/Temp
reg_key 'Software\ValriVan\Lanmetec' SLEEP_TIME=60 DB_PROVIDER=SqlServer DB_SERVER=127.0.0.1 DB_DATABASE=lanmetec \
  DB_USERNAME=lanmetec DB_PASSWORD=lanmetec MAIL_FOLDER="$PWD/.run/mail" SMTP_PORT=2525
reg_key 'Software\ValriVan\Lanmetec\SMTP' SMTP_MAIL_SERVER_MAIL_ADDRESS=lanmetec@localhost SMTP_HOST_NAME=127.0.0.1 \
  SMTP_PORT=2525
reg_key 'SOFTWARE\LANMETEC' Path="${RUN_DIR:-$PWD/.run}/site/" UPDATE_FTP_SERVER=127.0.0.1
