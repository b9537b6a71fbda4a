#!/bin/bash
# Starts (start) the local peers on 127.0.0.1 that the programs and tests talk to. Idempotent.
cd "$(dirname "$0")/.."
[ "$1" = start ] || { echo "usage: tools/peers.sh start"; exit 2; }
