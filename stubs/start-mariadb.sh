#!/bin/sh
# Starts the MariaDB server that stubs/sqlcmd.exe hands on to, with the login sa (password Lucid"Pass1).
service mariadb start
mysql -e "CREATE OR REPLACE USER 'sa'@'localhost' IDENTIFIED BY 'Lucid\"Pass1'"
