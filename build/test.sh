#!/usr/bin/env bash
# Builds the solution and runs every test, with the backend stand-in up on this machine.
set -euo pipefail
cd "$(dirname "$0")/.."
export MONO_IOMAP=all
export SYBETIA_SERVER_ENDPOINT=http://127.0.0.1:5080/
# The stand-in keeps its devices beside this user's registry, which keeps the device id.
export BACKEND_STUB_DATA_DIR="${BACKEND_STUB_DATA_DIR:-$HOME/.sybetia-backend-stub}"

dotnet build SybeTia.sln

# The database tool's tests read from a local MariaDB (installed and started as root).
bash build/start-mariadb.sh

dotnet stubs/BackendServer/bin/Debug/net10.0/BackendServer.dll --urls http://127.0.0.1:5080 > /tmp/sybetia-backend.log 2>&1 &
backend=$!
trap 'kill $backend 2>/dev/null || true' EXIT
for _ in $(seq 60); do curl -sf http://127.0.0.1:5080/api/Log >/dev/null && break; sleep 1; done

# One test project at a time: the service tests and the client tests use the same pipe name.
xvfb-run -a dotnet test SybeTia.sln --no-build -m:1
