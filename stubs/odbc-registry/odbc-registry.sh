#!/usr/bin/env bash
# Stand-in for the Windows ODBC driver manager's registry entries. On Windows the driver manager
# keeps the installed drivers and the DSNs in the registry, where the connection-string dialog's
# ODBC editor reads them; here unixODBC keeps them in /etc/odbcinst.ini, /etc/odbc.ini and
# ~/.odbc.ini. This script writes what unixODBC reports into Mono's registry (its files):
#   HKLM\SOFTWARE\ODBC\ODBCINST.INI\ODBC Drivers         one value per driver: "Installed"
#   HKLM\SOFTWARE\ODBC\ODBC.INI\ODBC Data Sources         one value per system DSN: its Driver
#   HKCU\Software\ODBC\ODBC.INI\ODBC Data Sources         one value per user DSN: its Driver
# Run it (as root, for the user whose HKCU it fills) after adding or removing a driver or DSN.
set -euo pipefail

xml() { sed -e 's/&/\&amp;/g' -e 's/</\&lt;/g' -e 's/>/\&gt;/g' -e 's/"/\&quot;/g'; }

# write_key FOLDER SCOPE: SCOPE is -d (drivers), -l (system DSNs) or -h (user DSNs)
write_key() {
    local folder=$1 scope=$2 name value
    mkdir -p "$folder"
    {
        echo "<values>"
        if [ "$scope" = -d ]; then list=$(odbcinst -q -d 2>/dev/null || true); else list=$(odbcinst -q -s "$scope" 2>/dev/null || true); fi
        while IFS= read -r name; do
            # odbcinst prints its errors on stdout too: only "[name]" lines are names
            [[ $name == \[*\] ]] || continue
            name=${name#[}; name=${name%]}
            if [ "$scope" = -d ]; then
                value=Installed
            else
                value=$(odbcinst -q -s "$scope" -n "$name" 2>/dev/null | sed -n 's/^[[:space:]]*[Dd]river[[:space:]]*=[[:space:]]*//p' | head -n 1 || true)
            fi
            echo "  <value name=\"$(printf '%s' "$name" | xml)\" type=\"string\">$(printf '%s' "$value" | xml)</value>"
        done <<< "$list"
        echo "</values>"
    } > "$folder/values.xml"
}

write_key "/etc/mono/registry/LocalMachine/software/odbc/odbcinst.ini/odbc drivers" -d
write_key "/etc/mono/registry/LocalMachine/software/odbc/odbc.ini/odbc data sources" -l
write_key "${HOME:-$(getent passwd "$(id -u)" | cut -d: -f6)}/.mono/registry/CurrentUser/software/odbc/odbc.ini/odbc data sources" -h
