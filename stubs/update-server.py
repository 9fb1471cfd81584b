#!/usr/bin/env python3
"""Stand-in for the update server that Zoom's About box asks for SoftwareUpdates.txt.
Zoom reaches it as its HTTP proxy (http_proxy). Every GET is answered with the bytes of FILE
as they are at that moment. Usage: update-server.py FILE [PORT]; it listens on 127.0.0.1
and prints the port."""
import http.server
import sys


class Handler(http.server.BaseHTTPRequestHandler):
    def do_GET(self):
        with open(sys.argv[1], "rb") as updates:
            body = updates.read()
        self.send_response(200)
        self.send_header("Content-Length", str(len(body)))
        self.end_headers()
        self.wfile.write(body)


server = http.server.HTTPServer(("127.0.0.1", int(sys.argv[2]) if len(sys.argv) > 2 else 0), Handler)
print(server.server_port, flush=True)
server.serve_forever()
