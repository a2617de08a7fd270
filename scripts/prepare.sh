#!/usr/bin/env bash
# Installs from Debian what the project needs when it is missing (Mono with Windows Forms and
# System.Web.Extensions, Xvfb, MariaDB, Noto UI fonts for the Thai texts), starts MariaDB and creates the database user that the
# example and the tests connect with (posuser / pospass on 127.0.0.1).
set -euo pipefail
SUDO=""; [ "$(id -u)" = 0 ] || SUDO=sudo
need=()
command -v mono >/dev/null || need+=(mono-devel)
[ -f /usr/lib/mono/4.5/System.Windows.Forms.dll ] || need+=(libmono-system-windows-forms4.0-cil)
[ -f /usr/lib/mono/4.5/System.Web.Extensions.dll ] || need+=(libmono-system-web-extensions4.0-cil)
command -v xvfb-run >/dev/null || need+=(xvfb xauth)
[ -x /usr/sbin/mariadbd ] || need+=(mariadb-server)
dpkg -s fonts-noto-ui-core >/dev/null 2>&1 || need+=(fonts-noto-ui-core)
if ((${#need[@]})); then
  $SUDO apt-get update -q
  DEBIAN_FRONTEND=noninteractive $SUDO apt-get install -y -q "${need[@]}"
fi
if ! $SUDO mysqladmin ping --silent >/dev/null 2>&1; then
  $SUDO service mariadb start || ($SUDO mysqld_safe >/dev/null 2>&1 &)
  for _ in $(seq 60); do $SUDO mysqladmin ping --silent >/dev/null 2>&1 && break; sleep 1; done
fi
$SUDO mysql -uroot <<'SQL'
CREATE USER IF NOT EXISTS 'posuser'@'127.0.0.1' IDENTIFIED BY 'pospass';
GRANT ALL PRIVILEGES ON *.* TO 'posuser'@'127.0.0.1';
SQL
