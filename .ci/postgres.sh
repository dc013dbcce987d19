#!/usr/bin/env bash
# Installs (if missing) and starts PostgreSQL 15, and prepares what the repository connection and
# the tests use: PostgreSQL listening on localhost and ::1, the role "sa" (the registry's default user, allowed to create the DLRepository
# database), trusted without a password on the loopback addresses only.
set -euo pipefail
if ! command -v pg_ctlcluster >/dev/null || [ ! -d /etc/postgresql/15/main ]; then
  apt-get update -qq
  DEBIAN_FRONTEND=noninteractive apt-get install -y -qq postgresql >/dev/null
fi
hba=/etc/postgresql/15/main/pg_hba.conf
if ! grep -q '^host all sa 127.0.0.1/32 trust' "$hba"; then
  sed -i '1i host all sa 127.0.0.1/32 trust\nhost all sa ::1/128 trust' "$hba"
fi
pg_ctlcluster 15 main start 2>/dev/null || pg_ctlcluster 15 main reload
for i in $(seq 1 30); do pg_isready -q -h 127.0.0.1 && break; sleep 1; done
su postgres -c "psql -qtAc \"SELECT 1 FROM pg_roles WHERE rolname = 'sa'\"" | grep -q 1 ||
  su postgres -c "psql -qc 'CREATE ROLE sa LOGIN CREATEDB'"
# The tests' server whose login fails is reached at ::1, which /etc/hosts may not give localhost.
if ! su postgres -c "psql -qtAc 'SHOW listen_addresses'" | grep -q '::1'; then
  su postgres -c "psql -qc \"ALTER SYSTEM SET listen_addresses = 'localhost,::1'\""
  pg_ctlcluster 15 main restart
  for i in $(seq 1 30); do pg_isready -q -h 127.0.0.1 && break; sleep 1; done
fi
