#!/usr/bin/env python3
"""Stand-in for the vendor's licence server (the pages class API of the installer posts to) and its
registration site: it refuses every request with 403 Forbidden and keeps nothing. No key is made.
Usage: licencas.py [--port 18083]   (listens on 127.0.0.1 only)
"""
import argparse
from http.server import BaseHTTPRequestHandler, ThreadingHTTPServer


class Recusa(BaseHTTPRequestHandler):
    def recusar(self):
        corpo = b'licence refused'
        self.send_response(403)
        self.send_header('Content-Type', 'text/plain')
        self.send_header('Content-Length', str(len(corpo)))
        self.end_headers()
        self.wfile.write(corpo)

    do_GET = do_POST = do_PUT = do_PATCH = do_DELETE = do_HEAD = recusar


if __name__ == '__main__':
    a = argparse.ArgumentParser()
    a.add_argument('--port', type=int, default=18083)
    ThreadingHTTPServer(('127.0.0.1', a.parse_args().port), Recusa).serve_forever()
