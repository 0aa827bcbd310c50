#!/bin/bash
# Local servers for ControlDeHoras: MariaDB on 127.0.0.1:23306 and slapd on ldap://127.0.0.1/ (port 389).
#
#   db/servers.sh install   apt-get install mariadb-server/-client, slapd, ldap-utils, openssl (non-interactive, idempotent)
#   db/servers.sh start     fresh MariaDB + fresh LDAP directory (stops any earlier run of this script first)
#   db/servers.sh stop      stops both
#   db/servers.sh status    says what is running
#   db/servers.sh socket    prints the MariaDB socket path (root logs in over it without a password:
#                           mariadb --no-defaults --socket="$(db/servers.sh socket)" -uroot)
#   db/servers.sh sql [DB]  runs SQL from stdin as root over the socket (e.g. echo 'SELECT 1' | db/servers.sh sql intranet)
#
# MariaDB: databases intranet, Preproduccion (stored as preproduccion: lower_case_table_names=1) and murano;
#          account app / apppw ('app'@'%' and 'app'@'localhost') with ALL on the three.
# LDAP:    suffix dc=solvirel-e,dc=com, admin cn=admin,dc=solvirel-e,dc=com / adminpw,
#          user uid=demo,ou=people,dc=solvirel-e,dc=com / demopw (mail demo@solvirel-e.com).
# State lives in $CDH_SERVERS_DIR (default: <repo>/.servers), rebuilt from scratch by every start.
# slapd runs from its own config in that folder (slapd -F), so the system's /etc/ldap is left alone.
set -e

ROOT="$(cd "$(dirname "${BASH_SOURCE[0]}")/.." && pwd)"
D="${CDH_SERVERS_DIR:-$ROOT/.servers}"
PORT=23306
SOCK="$D/mysqld.sock"
# a unix socket path must stay under ~107 bytes; fall back to /tmp for deep checkouts
if [ ${#SOCK} -gt 100 ]; then
    SOCK="/tmp/cdh-mysqld-$(printf '%s' "$D" | md5sum | cut -c1-12).sock"
fi
SUFFIX="dc=solvirel-e,dc=com"
ADMIN_DN="cn=admin,$SUFFIX"
ADMIN_PW="adminpw"
DEMO_PW="demopw"

log() { echo "servers.sh: $*" >&2; }

root_sql() { mariadb --no-defaults --socket="$SOCK" -uroot "$@"; }

pid_alive() { [ -f "$1" ] && kill -0 "$(cat "$1")" 2>/dev/null; }

do_install() {
    export DEBIAN_FRONTEND=noninteractive
    local need=""
    for p in mariadb-server mariadb-client slapd ldap-utils openssl; do
        dpkg -s "$p" 2>/dev/null | grep -q '^Status: install ok installed' || need="$need $p"
    done
    if [ -z "$need" ]; then log "install: all packages present"; return 0; fi
    debconf-set-selections <<'P'
slapd slapd/no_configuration boolean false
slapd slapd/domain string solvirel-e.com
slapd shared/organization string solvirel-e
slapd slapd/password1 password adminpw
slapd slapd/password2 password adminpw
slapd slapd/purge_database boolean true
slapd slapd/move_old_database boolean true
P
    apt-get install -y -q $need || { apt-get update -q && apt-get install -y -q $need; }
}

stop_mariadb() {
    if pid_alive "$D/mysqld.pid"; then
        local pid; pid="$(cat "$D/mysqld.pid")"
        mariadb-admin --no-defaults --socket="$SOCK" -uroot shutdown >/dev/null 2>&1 || kill "$pid" 2>/dev/null || true
        for _ in $(seq 100); do kill -0 "$pid" 2>/dev/null || break; sleep 0.1; done
        kill -0 "$pid" 2>/dev/null && kill -9 "$pid" 2>/dev/null || true
    fi
    rm -f "$D/mysqld.pid"
}

stop_slapd() {
    if pid_alive "$D/slapd.pid"; then
        local pid; pid="$(cat "$D/slapd.pid")"
        kill "$pid" 2>/dev/null || true
        for _ in $(seq 100); do kill -0 "$pid" 2>/dev/null || break; sleep 0.1; done
        kill -0 "$pid" 2>/dev/null && kill -9 "$pid" 2>/dev/null || true
    fi
    rm -f "$D/slapd.pid"
}

port_busy() { (exec 3<>"/dev/tcp/127.0.0.1/$1") 2>/dev/null; }

start_mariadb() {
    rm -rf "$D/data" "$D/mysqld.log" "$D/install.log" "$SOCK"
    mkdir -p "$D"
    if port_busy "$PORT"; then log "port $PORT is already in use by another process"; exit 1; fi
    mariadb-install-db --no-defaults --datadir="$D/data" --user=root --auth-root-authentication-method=normal \
        --skip-test-db --lower-case-table-names=1 >"$D/install.log" 2>&1 \
        || { cat "$D/install.log" >&2; exit 1; }
    # A self-signed certificate, so that the program's connections (SslMode=Required) are encrypted.
    openssl req -x509 -newkey rsa:2048 -nodes -days 3650 -subj "/CN=127.0.0.1" \
        -keyout "$D/mysqld-key.pem" -out "$D/mysqld-cert.pem" >>"$D/install.log" 2>&1 \
        || { cat "$D/install.log" >&2; exit 1; }
    mariadbd --no-defaults --datadir="$D/data" --port=$PORT --bind-address=127.0.0.1 --socket="$SOCK" \
        --pid-file="$D/mysqld.pid" --user=root --lower-case-table-names=1 \
        --character-set-server=utf8mb4 --collation-server=utf8mb4_general_ci \
        --ssl-cert="$D/mysqld-cert.pem" --ssl-key="$D/mysqld-key.pem" >"$D/mysqld.log" 2>&1 &
    for _ in $(seq 150); do
        mariadb-admin --no-defaults --socket="$SOCK" -uroot ping >/dev/null 2>&1 && break
        sleep 0.2
    done
    mariadb-admin --no-defaults --socket="$SOCK" -uroot ping >/dev/null 2>&1 \
        || { log "MariaDB did not start"; tail -20 "$D/mysqld.log" >&2; exit 1; }

    root_sql <<'SQL'
CREATE DATABASE intranet;
CREATE DATABASE Preproduccion;
CREATE DATABASE murano;
CREATE USER 'app'@'%' IDENTIFIED BY 'apppw';
CREATE USER 'app'@'localhost' IDENTIFIED BY 'apppw';
GRANT ALL ON intranet.* TO 'app'@'%';
GRANT ALL ON Preproduccion.* TO 'app'@'%';
GRANT ALL ON murano.* TO 'app'@'%';
GRANT ALL ON intranet.* TO 'app'@'localhost';
GRANT ALL ON Preproduccion.* TO 'app'@'localhost';
GRANT ALL ON murano.* TO 'app'@'localhost';
SQL
    # murano first: schema.sql has a view on murano.murano_Proveedores
    root_sql murano <"$ROOT/stubs/murano.sql"
    for db in intranet Preproduccion; do
        root_sql "$db" <"$ROOT/db/schema.sql"
        root_sql "$db" <"$ROOT/db/user.sql"
    done
    mariadb --no-defaults --protocol=TCP -h127.0.0.1 -P$PORT -uapp -papppw intranet -e 'SELECT 1' >/dev/null \
        || { log "app login over TCP failed"; exit 1; }
    log "MariaDB up on 127.0.0.1:$PORT (socket $SOCK)"
}

start_slapd() {
    rm -rf "$D/slapd.d" "$D/ldap-data" "$D/slapd.log"
    mkdir -p "$D/slapd.d" "$D/ldap-data"
    if port_busy 389; then log "port 389 is already in use by another process (a system slapd?)"; exit 1; fi
    local modpath=/usr/lib/ldap
    local admin_hash demo_hash
    admin_hash="$(slappasswd -s "$ADMIN_PW")"
    demo_hash="$(slappasswd -s "$DEMO_PW")"
    cat >"$D/config.ldif" <<EOF
dn: cn=config
objectClass: olcGlobal
cn: config
olcPidFile: $D/slapd.pid

dn: cn=module{0},cn=config
objectClass: olcModuleList
cn: module{0}
olcModulePath: $modpath
olcModuleLoad: back_mdb

dn: cn=schema,cn=config
objectClass: olcSchemaConfig
cn: schema

include: file:///etc/ldap/schema/core.ldif
include: file:///etc/ldap/schema/cosine.ldif
include: file:///etc/ldap/schema/nis.ldif
include: file:///etc/ldap/schema/inetorgperson.ldif

dn: olcDatabase={-1}frontend,cn=config
objectClass: olcDatabaseConfig
objectClass: olcFrontendConfig
olcDatabase: {-1}frontend

dn: olcDatabase={0}config,cn=config
objectClass: olcDatabaseConfig
olcDatabase: {0}config
olcAccess: {0}to * by dn.exact=gidNumber=0+uidNumber=0,cn=peercred,cn=external,cn=auth manage by * break

dn: olcDatabase={1}mdb,cn=config
objectClass: olcDatabaseConfig
objectClass: olcMdbConfig
olcDatabase: {1}mdb
olcDbDirectory: $D/ldap-data
olcSuffix: $SUFFIX
olcRootDN: $ADMIN_DN
olcRootPW: $admin_hash
olcDbIndex: objectClass eq
olcDbIndex: uid,mail eq
olcAccess: {0}to attrs=userPassword by self write by anonymous auth by * none
olcAccess: {1}to * by * read
EOF
    cat >"$D/people.ldif" <<EOF
dn: $SUFFIX
objectClass: top
objectClass: dcObject
objectClass: organization
o: solvirel-e
dc: solvirel-e

dn: cn=admin,$SUFFIX
objectClass: organizationalRole
cn: admin

dn: ou=people,$SUFFIX
objectClass: organizationalUnit
ou: people

dn: uid=demo,ou=people,$SUFFIX
objectClass: inetOrgPerson
uid: demo
cn: Usuario Demo
givenName: Usuario
sn: Demo
mail: demo@solvirel-e.com
userPassword: $demo_hash
EOF
    slapadd -n 0 -F "$D/slapd.d" -l "$D/config.ldif" >"$D/slapd.log" 2>&1 || { cat "$D/slapd.log" >&2; exit 1; }
    slapadd -n 1 -F "$D/slapd.d" -l "$D/people.ldif" >>"$D/slapd.log" 2>&1 || { cat "$D/slapd.log" >&2; exit 1; }
    # runs as root (no -u): the whole state is in $D; daemonizes and writes $D/slapd.pid
    slapd -F "$D/slapd.d" -h "ldap://127.0.0.1/" >>"$D/slapd.log" 2>&1 || { cat "$D/slapd.log" >&2; exit 1; }
    for _ in $(seq 100); do
        ldapwhoami -x -H ldap://127.0.0.1/ -D "uid=demo,ou=people,$SUFFIX" -w "$DEMO_PW" >/dev/null 2>&1 && break
        sleep 0.1
    done
    ldapwhoami -x -H ldap://127.0.0.1/ -D "uid=demo,ou=people,$SUFFIX" -w "$DEMO_PW" >/dev/null \
        || { log "slapd did not answer"; exit 1; }
    log "slapd up on ldap://127.0.0.1/ ($SUFFIX)"
}

case "${1:-}" in
    install) do_install ;;
    start)
        stop_slapd; stop_mariadb
        start_mariadb
        start_slapd
        ;;
    stop) stop_slapd; stop_mariadb; log "stopped" ;;
    status)
        pid_alive "$D/mysqld.pid" && echo "mariadb: running (pid $(cat "$D/mysqld.pid"), 127.0.0.1:$PORT)" || echo "mariadb: stopped"
        pid_alive "$D/slapd.pid" && echo "slapd: running (pid $(cat "$D/slapd.pid"), ldap://127.0.0.1/)" || echo "slapd: stopped"
        ;;
    socket) echo "$SOCK" ;;
    sql) shift; root_sql "$@" ;;
    *) echo "usage: $0 install|start|stop|status|socket|sql [DB]" >&2; exit 2 ;;
esac
