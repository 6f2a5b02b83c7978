#!/usr/bin/env bash
# Starts the analyser stand-in (VspDevice) inside a network namespace of its own, joined to this
# machine by a veth pair, so it has a test-host address: the program refuses loopback analysers.
# Run as root after `dotnet build`:  stubs/VspDevice/netns.sh [2|4|8] [channel ...]
# Configure the printed address in Instrumentos. Stop with Ctrl-C, then `ip netns del vsp`.
set -euo pipefail
NS=${VSP_NS:-vsp}
HOST_IP=${VSP_HOST_IP:-10.231.0.1}
DEV_IP=${VSP_IP:-10.231.0.2}
EXE="$(cd "$(dirname "$0")" && pwd)/bin/Debug/net48/VspDevice.exe"
if ! ip netns list | grep -qw "$NS"; then
  ip netns add "$NS"
  ip link add "$NS-host" type veth peer name "$NS-dev"
  ip link set "$NS-dev" netns "$NS"
  ip addr add "$HOST_IP/24" dev "$NS-host"
  ip link set "$NS-host" up
  ip netns exec "$NS" ip addr add "$DEV_IP/24" dev "$NS-dev"
  ip netns exec "$NS" ip link set "$NS-dev" up
  ip netns exec "$NS" ip link set lo up
fi
echo "analyser address: $DEV_IP"
exec ip netns exec "$NS" mono "$EXE" "$DEV_IP" "${1:-4}" "${@:2}"
