#!/usr/bin/env python3
"""Stand-in for the CNPJ lookup web service: GET /v1/cnpj/<cnpj> answers the company of cnpjs.json
(beside this file) with that CNPJ, digits only, as JSON; an unknown CNPJ gets 404.
Usage: cnpj_ws.py [--port 18082]   (listens on 127.0.0.1 only)
"""
import argparse, json, os, re
from http.server import BaseHTTPRequestHandler, ThreadingHTTPServer

with open(os.path.join(os.path.dirname(os.path.abspath(__file__)), 'cnpjs.json'), encoding='utf-8') as f:
    EMPRESAS = {re.sub(r'\D', '', e['cnpj']): e for e in json.load(f)}


class Consulta(BaseHTTPRequestHandler):
    def do_GET(self):
        m = re.fullmatch(r'/v1/cnpj/(\d+)', self.path)
        empresa = EMPRESAS.get(m.group(1)) if m else None
        corpo = json.dumps(empresa if empresa else {'status': 'ERROR', 'message': 'CNPJ inválido'}).encode()
        self.send_response(200 if empresa else 404)
        self.send_header('Content-Type', 'application/json; charset=utf-8')
        self.send_header('Content-Length', str(len(corpo)))
        self.end_headers()
        self.wfile.write(corpo)


if __name__ == '__main__':
    a = argparse.ArgumentParser()
    a.add_argument('--port', type=int, default=18082)
    ThreadingHTTPServer(('127.0.0.1', a.parse_args().port), Consulta).serve_forever()
