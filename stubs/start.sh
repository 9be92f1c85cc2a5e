#!/bin/bash
# stubs/start.sh — stands in for the product's outside services: MariaDB (in place of the Oracle server)
# and CUPS with the cups-pdf printer (in place of the slip printer). Run as root; safe to run again
# (the database H0322MT is dropped and rebuilt from src/sql/*.sql and stubs/sample*.sql every time).
set -e
cd "$(dirname "$0")/.."

# --- MariaDB on 127.0.0.1:3306 ---
if ! mysqladmin ping --silent >/dev/null 2>&1; then
  setsid service mariadb start >/dev/null 2>&1 </dev/null || {
    mkdir -p /run/mysqld && chown mysql:mysql /run/mysqld
    (setsid mysqld_safe --bind-address=127.0.0.1 --port=3306 >/dev/null 2>&1 &)
  }
  for i in $(seq 60); do mysqladmin ping --silent >/dev/null 2>&1 && break; sleep 1; done
fi
mysql <<'SQL'
DROP DATABASE IF EXISTS H0322MT;
CREATE DATABASE H0322MT CHARACTER SET utf8mb4;
CREATE USER IF NOT EXISTS 'h0322mt'@'127.0.0.1' IDENTIFIED BY 'h0322mt';
CREATE USER IF NOT EXISTS 'h0322mt'@'localhost' IDENTIFIED BY 'h0322mt';
GRANT ALL PRIVILEGES ON H0322MT.* TO 'h0322mt'@'127.0.0.1', 'h0322mt'@'localhost';
SQL
shopt -s nullglob; export LC_ALL=C
for f in src/sql/*.sql stubs/sample*.sql; do
  echo "loading $f"
  mysql --default-character-set=utf8mb4 H0322MT < "$f"
done

# --- CUPS with cups-pdf as the default printer "PDF" ---
lpstat -r 2>/dev/null | grep -q 'is running' || setsid cupsd </dev/null
for i in $(seq 30); do lpstat -r 2>/dev/null | grep -q 'is running' && break; sleep 1; done
lpstat -p PDF >/dev/null 2>&1 || lpadmin -p PDF -E -v cups-pdf:/ -P /usr/share/ppd/cups-pdf/CUPS-PDF_opt.ppd 2>/dev/null
lpadmin -d PDF
echo "MariaDB: 127.0.0.1:3306 database H0322MT (user h0322mt / h0322mt)"
echo "Printer: PDF (default); printed PDFs land in \$HOME/PDF of the printing user (root: /root/PDF)"
