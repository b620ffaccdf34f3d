#!/bin/bash
# Installs from Debian's packages what the program and its tests need, then starts MariaDB with
# the schema and the user that src/App.config names, and the FTP server that it names. Both are
# left running; a second call finds them up and does nothing more.
set -e
cd "$(dirname "$0")"
FTP_ROOT=/var/tmp/devmode-ftp

missing=""
for package in mono-devel libmono-system-windows-forms4.0-cil xvfb fonts-wqy-microhei mariadb-server python3-pyftpdlib; do
    dpkg -s "$package" >/dev/null 2>&1 || missing="$missing $package"
done
if [ -n "$missing" ]; then
    apt-get update -qq
    DEBIAN_FRONTEND=noninteractive apt-get install -y -qq $missing >/dev/null
fi

if ! mysqladmin ping >/dev/null 2>&1; then
    service mariadb start >/dev/null
fi
if ! mysql -e "USE pelretia_rcu_db" 2>/dev/null; then
    mysql < src/schema.sql
    mysql -e "CREATE USER IF NOT EXISTS 'devmode'@'localhost' IDENTIFIED BY 'devmode-pass';
              GRANT ALL ON pelretia_rcu_db.* TO 'devmode'@'localhost';"
fi

if ! (exec 3<>/dev/tcp/127.0.0.1/2121) 2>/dev/null; then
    mkdir -p $FTP_ROOT/Data/Firmware $FTP_ROOT/Data/Model/RCUModel $FTP_ROOT/Data/Model/485Model $FTP_ROOT/Data/Model/BaseModel
    nohup /usr/bin/python3 -m pyftpdlib -i 127.0.0.1 -p 2121 -u devmode -P devmode-pass -d $FTP_ROOT -w \
        >/var/tmp/devmode-ftp.log 2>&1 &
    for _ in $(seq 50); do
        (exec 3<>/dev/tcp/127.0.0.1/2121) 2>/dev/null && break
        sleep 0.2
    done
fi
