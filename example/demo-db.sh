#!/usr/bin/env bash
# Creates the three databases that the example works on, with demo data dated today: the POS
# database posdb (the library's PMSCMC_* tables and the POS stand-in tables), the PMS stand-in
# cmcpms and the AR stand-in cmcar. Existing databases of these names are replaced.
set -euo pipefail
cd "$(dirname "$0")/.."
bash scripts/prepare.sh
sql() { mysql -uposuser -ppospass -h127.0.0.1 "$@"; }
for db in posdb cmcpms cmcar; do
  sql -e "DROP DATABASE IF EXISTS $db; CREATE DATABASE $db CHARACTER SET utf8mb4"
done
sql posdb < src/sql/PMSCMC_Schema.sql
sql posdb < stubs/sql/pos.sql
sql cmcpms < stubs/sql/pms.sql
sql cmcar < stubs/sql/ar.sql
sql < example/demo-data.sql
echo "databases posdb, cmcpms and cmcar are ready"
