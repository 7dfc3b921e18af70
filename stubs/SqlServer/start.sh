#!/usr/bin/env bash
# Starts the SQL Server stand-in on localhost,<port> (default 14333) with what Trusted_Connection=True
# needs here: a local Kerberos realm (Debian's krb5-kdc), a principal for this user and one for
# MSSQLSvc/localhost:<port>, and a ticket for this user. Its output goes to sqlserver.log, its PID to
# sqlserver.pid, in the temp folder.
set -eu
port=${1:-14333}
here=$(cd "$(dirname "$0")" && pwd)
realm=WIRE.LOCAL
kdc=/var/lib/wire-krb5kdc
export KRB5_KDC_PROFILE=$kdc/kdc.conf
mkdir -p $kdc
cat > /etc/krb5.conf <<CONF
[libdefaults]
    default_realm = $realm
    dns_lookup_kdc = false
    rdns = false
[realms]
    $realm = {
        kdc = 127.0.0.1
    }
[domain_realm]
    localhost = $realm
CONF
cat > $KRB5_KDC_PROFILE <<CONF
[realms]
    $realm = {
        database_name = $kdc/principal
        key_stash_file = $kdc/stash
        kdc_ports = 88
    }
CONF
[ -f $kdc/principal ] || kdb5_util create -s -r $realm -P "wire-kdc-$(date +%s%N)" >/dev/null
kadmin.local -q "addprinc -pw wire $(id -un)" >/dev/null 2>&1 || true
kadmin.local -q "addprinc -randkey MSSQLSvc/localhost:$port" >/dev/null 2>&1 || true
pgrep -x krb5kdc >/dev/null || krb5kdc
echo wire | kinit "$(id -un)" >/dev/null
nohup mono "$here/bin/Debug/net48/SqlServer.exe" "$port" > "${TMPDIR:-/tmp}/sqlserver.log" 2>&1 &
echo $! > "${TMPDIR:-/tmp}/sqlserver.pid"
sleep 1
