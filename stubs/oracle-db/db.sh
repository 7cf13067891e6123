#!/usr/bin/env bash
# Stand-in for the host's Oracle database: installs MariaDB when it is missing, starts a private
# server on this machine (its own data folder and port, lower_case_table_names=1) and loads anew
# the schema (src/db/schema.sql), the stand-in's own objects (uchk00.sql) and the sample rows
# (sample.sql). The service, host:port/database, is the setting UCHKEXT00_SERVICE.
set -euo pipefail
here=$(cd "$(dirname "$0")" && pwd)
service=${UCHKEXT00_SERVICE:-127.0.0.1:3307/uchkext00}
hostport=${service%%/*}
db=${service#*/}
host=${hostport%%:*}
port=${hostport##*:}
dir=${UCHKEXT00_DB_DIR:-/tmp/uchkext00-mariadb}

if ! command -v mariadbd >/dev/null; then
    apt-get update -qq
    DEBIAN_FRONTEND=noninteractive apt-get install -y -qq mariadb-server >/dev/null
fi

client() { mariadb --protocol=tcp -h "$host" -P "$port" -u root --default-character-set=utf8mb4 \
    --init-command="SET sql_mode = 'ORACLE,NO_BACKSLASH_ESCAPES'" "$@"; }

if ! client -e 'SELECT 1' >/dev/null 2>&1; then
    if [ ! -d "$dir/mysql" ]; then
        mariadb-install-db --user=root --datadir="$dir" --auth-root-authentication-method=normal \
            --lower-case-table-names=1 >/dev/null
    fi
    nohup mariadbd --user=root --datadir="$dir" --socket="$dir/sock" --port="$port" \
        --bind-address="$host" --lower-case-table-names=1 --character-set-server=utf8mb4 \
        >"$dir.log" 2>&1 &
    for _ in $(seq 60); do
        client -e 'SELECT 1' >/dev/null 2>&1 && break
        sleep 1
    done
fi

client -e "DROP DATABASE IF EXISTS \`$db\`; CREATE DATABASE \`$db\`"
for script in "$here/../../src/db/schema.sql" "$here/uchk00.sql" "$here/sample.sql"; do
    client "$db" <"$script"
done
echo "database ready at $service"
