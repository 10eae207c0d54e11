#!/bin/sh
# Stand-in for the vendor's update server, which only serves files: serves the folder given
# as first argument on 127.0.0.1 at the port given as second argument (default 8080).
# Usage: sh stubs/update-server.sh FOLDER [PORT]
exec python3 -m http.server "${2:-8080}" --bind 127.0.0.1 --directory "$1"
