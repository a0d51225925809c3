#!/usr/bin/env bash
# Builds everything, then runs the tests ("bash run.sh", or "bash run.sh test") or the example
# ("bash run.sh example [machine]") in a private network namespace with only loopback up, under
# Xvfb, against the stand-in server of stubs/Server. Needs root (unshare), Mono, Xvfb and the .NET SDK.
set -euo pipefail
cd "$(dirname "$0")"
what=${1:-test}
if [ "${RUN_IN_NAMESPACE:-}" != 1 ]; then
  # Restore and build out here: the namespace has no registry.
  for project in stubs/Server/Server.vbproj tests/RemoteClient.Tests example/Example.vbproj; do
    dotnet build "$project" -nologo -v q
  done
  exec unshare -n env RUN_IN_NAMESPACE=1 bash "$0" "$@"
fi
if [ -z "${DISPLAY:-}" ]; then
  ip link set lo up
  exec xvfb-run -a bash "$0" "$@"
fi

start_server() {
  log=$(mktemp)
  mono stubs/Server/bin/Debug/net48/Server.exe > "$log" 2>&1 &
  server=$!
  trap 'kill $server 2>/dev/null || true' EXIT
  for _ in $(seq 100); do
    grep -q ready "$log" && return 0
    sleep 0.2
  done
  cat "$log"; echo "The stand-in server did not start."; exit 1
}

if [ "$what" = example ]; then
  start_server
  mono example/bin/Debug/net48/Example.exe "${2:-localhost}"
else
  # The tests for a machine with no server run before the server starts.
  dotnet test tests/RemoteClient.Tests --no-build --filter "Server=none"
  start_server
  dotnet test tests/RemoteClient.Tests --no-build --filter "Server!=none"
fi
