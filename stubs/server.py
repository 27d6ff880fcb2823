#!/usr/bin/env python3
"""Stand-in for the patch and file servers: one HTTP server on 127.0.0.1, used as the programs'
HTTP proxy. A request for http://<host>/<path> is answered from <root>/<host>/<path>; anything
else is 404. --rate limits the bytes per second sent for each response (0: no limit)."""
import argparse, http.server, os, time, urllib.parse

parser = argparse.ArgumentParser()
parser.add_argument("root")
parser.add_argument("--port", type=int, default=8080)
parser.add_argument("--rate", type=int, default=0)
options = parser.parse_args()


class Handler(http.server.BaseHTTPRequestHandler):
    protocol_version = "HTTP/1.0"

    def do_GET(self):
        url = urllib.parse.urlsplit(self.path)
        host = url.hostname or self.headers.get("Host", "").split(":")[0]
        root = os.path.realpath(os.path.join(options.root, host))
        name = os.path.realpath(os.path.join(root, urllib.parse.unquote(url.path).lstrip("/")))
        if not host or not name.startswith(root + os.sep) or not os.path.isfile(name):
            self.send_error(404)
            return
        with open(name, "rb") as f:
            data = f.read()
        self.send_response(200)
        self.send_header("Content-Length", str(len(data)))
        self.send_header("Content-Type", "application/octet-stream")
        self.end_headers()
        step = options.rate // 10 if options.rate else len(data) or 1
        for start in range(0, len(data), step):
            self.wfile.write(data[start:start + step])
            if options.rate:
                time.sleep(0.1)


http.server.ThreadingHTTPServer(("127.0.0.1", options.port), Handler).serve_forever()
