#!/bin/sh
# Stands in for run.bat, the batch file beside the request window's exe that starts its API
# server; the build copies this script and server.js beside Window.exe, and this runs the node
# server (localhost:3000 and :1337) from there. No exec: Mono names its own child by its full
# path, so node runs as a grandchild to be named "node", as Form1's process checks expect.
node "$(dirname "$0")/server.js"
