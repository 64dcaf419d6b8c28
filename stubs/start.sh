#!/bin/bash
# stubs/start.sh: installs and starts the stand-ins H7816RS needs, as root, on Debian 12.
#   Oracle database -> MariaDB in sql_mode=ORACLE (database, user, password h7816rs on 127.0.0.1)
#   printer         -> CUPS with cups-pdf, a default printer named PDF (output lands in ~/PDF)
# Also installs Mono, Xvfb and Japanese fonts and the ja_JP.UTF-8 locale. Safe to run again.
set -euo pipefail
REPO="$(cd "$(dirname "${BASH_SOURCE[0]}")/.." && pwd)"

# 1. Debian packages that are missing
missing=()
for p in mono-complete mariadb-server xvfb cups printer-driver-cups-pdf fonts-ipafont-gothic xauth locales; do
    dpkg-query -W -f='${Status}' "$p" 2>/dev/null | grep -q "install ok installed" || missing+=("$p")
done
if [ ${#missing[@]} -gt 0 ]; then
    apt-get update
    DEBIAN_FRONTEND=noninteractive apt-get install -y "${missing[@]}"
fi

# 2. ja_JP.UTF-8 locale (LANG=ja_JP.UTF-8)
if ! locale -a | grep -qix 'ja_JP.utf8'; then
    sed -i 's/^# *ja_JP.UTF-8 UTF-8/ja_JP.UTF-8 UTF-8/' /etc/locale.gen
    grep -q '^ja_JP.UTF-8 UTF-8' /etc/locale.gen || echo 'ja_JP.UTF-8 UTF-8' >> /etc/locale.gen
    locale-gen
fi

# 3. MariaDB in Oracle mode
cat > /etc/mysql/mariadb.conf.d/99-h7816rs.cnf <<'CNF'
[mysqld]
sql_mode = ORACLE
character-set-server = utf8mb4
collation-server = utf8mb4_general_ci
bind-address = 127.0.0.1
port = 3306
CNF
if ! mysqladmin ping >/dev/null 2>&1; then
    service mariadb start
fi
for i in $(seq 60); do mysqladmin ping >/dev/null 2>&1 && break; sleep 1; done
mysqladmin ping >/dev/null
# a server started before the config file was written gets the mode too
mysql -e "SET GLOBAL sql_mode = 'ORACLE'"
mysql <<'SQL'
CREATE DATABASE IF NOT EXISTS h7816rs CHARACTER SET utf8mb4;
CREATE OR REPLACE USER 'h7816rs'@'127.0.0.1' IDENTIFIED BY 'h7816rs';
CREATE OR REPLACE USER 'h7816rs'@'localhost' IDENTIFIED BY 'h7816rs';
GRANT ALL PRIVILEGES ON h7816rs.* TO 'h7816rs'@'127.0.0.1';
GRANT ALL PRIVILEGES ON h7816rs.* TO 'h7816rs'@'localhost';
FLUSH PRIVILEGES;
SQL
mysql --default-character-set=utf8mb4 h7816rs < "$REPO/db/H7816RS.sql"

# 4. CUPS with a default cups-pdf printer named PDF
if ! lpstat -r 2>/dev/null | grep -q 'is running'; then
    cupsd
fi
for i in $(seq 30); do lpstat -r 2>/dev/null | grep -q 'is running' && break; sleep 1; done
lpstat -r | grep -q 'is running'
model="$(lpinfo -m | grep -i 'cups-pdf' | head -n1 | cut -d' ' -f1)"
[ -n "$model" ]
lpadmin -p PDF -v cups-pdf:/ -E -m "$model"
lpadmin -d PDF
echo "start.sh: MariaDB (sql_mode=ORACLE) and CUPS (default printer PDF) are ready"
