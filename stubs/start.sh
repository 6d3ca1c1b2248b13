#!/usr/bin/env bash
# Starts, on this machine, what stands in for the Windows servers that the programs and tests use:
# MariaDB with the Commandes schema, a local Kerberos realm with a ticket for Integrated Security,
# the SQL Server stand-in (stubs/SqlServer) and an X display (Xvfb :99). Run as root; it can be
# run again. Packages: mariadb-server krb5-kdc krb5-admin-server krb5-user xvfb (see .ci/run).
#
# The programs connect to this machine's own name, which Mono resolves to the machine's network
# interfaces, or to 127.0.0.1 where loopback is the only one: so the stand-ins and the programs
# run in the network namespace "commandes", which has only loopback (stubs/run runs a command
# there). MariaDB stays outside and is reached through its socket file.
set -euo pipefail
cd "$(dirname "$0")/.."
host=$(hostname)

ip netns list | grep -q '^commandes' || ip netns add commandes
ip netns exec commandes ip link set lo up
getent hosts "$host" | grep -q '^127\.' || echo "127.0.0.1 $host" >> /etc/hosts
run="ip netns exec commandes"

service mariadb start > /dev/null
mysql < 010_CommandesDataClasses/sql/Commandes.sql
# The MariaDB account that integrated (Kerberos) logins are given by the stand-in.
mysql -e "CREATE USER IF NOT EXISTS 'integrated'@'localhost' IDENTIFIED BY 'integrated';
  GRANT EXECUTE ON Commandes.* TO 'integrated'@'localhost';"

# Kerberos: realm COMMANDES.TEST, its KDC on localhost, principals for the stand-in's service
# name (MSSQLSvc/<host>) and for root, whose ticket the programs and tests use.
realm=COMMANDES.TEST
cat > /etc/krb5.conf <<CONF
[libdefaults]
  default_realm = $realm
  dns_lookup_kdc = false
  dns_lookup_realm = false
  rdns = false
[realms]
  $realm = {
    kdc = localhost
    admin_server = localhost
  }
CONF
cat > /etc/krb5kdc/kdc.conf <<CONF
[realms]
  $realm = {
    database_name = /var/lib/krb5kdc/principal
    key_stash_file = /etc/krb5kdc/stash
  }
CONF
if [ ! -e /var/lib/krb5kdc/principal ]; then
  kdb5_util create -s -r $realm -P kdc-master > /dev/null
  kadmin.local -q "addprinc -pw root root" > /dev/null
  kadmin.local -q "addprinc -randkey MSSQLSvc/$host" > /dev/null
  kadmin.local -q "addprinc -randkey MSSQLSvc/localhost" > /dev/null
fi
pkill -x krb5kdc || true
$run krb5kdc
echo root | $run kinit root > /dev/null

dotnet build stubs/SqlServer/SqlServer.csproj -v q -nologo > /dev/null
pkill -f SqlServer.dll || true
pkill -x Xvfb || true
sleep 0.5
nohup $run dotnet stubs/SqlServer/bin/Debug/net10.0/SqlServer.dll > /tmp/sqlserver-standin.log 2>&1 &
nohup $run Xvfb :99 -screen 0 1024x768x24 > /dev/null 2>&1 &
for i in $(seq 50); do $run bash -c 'exec 3<>/dev/tcp/127.0.0.1/1433' 2>/dev/null && break; sleep 0.2; done
