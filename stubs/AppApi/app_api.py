#!/usr/bin/env python3
"""Stand-in for the vendor's app data API (Bubble-style) and the Supabase REST API (PostgREST).

It keeps, in memory, every object it is sent and answers only from them:
  <base>/[version-test/]api/1.1/obj/<type>          GET (constraints filter) / POST (create)
  <base>/[version-test/]api/1.1/obj/<type>/<id>     GET / PATCH / PUT / DELETE
  <base>/[version-test/]api/1.1/obj/<type>/bulk     POST, one JSON object a line
  <base>/[version-test/]api/1.1/wf/<name>           POST keeps the call; GET lists the calls kept
  <base>/rest/v1/<table>                            GET / POST / PATCH / DELETE with col=eq.value
Bodies may be JSON, multipart form data, url-encoded forms or plain text lines.
Usage: app_api.py [--port 18080]   (listens on 127.0.0.1 only)
"""
import argparse, email.parser, email.policy, json, random, re, threading, time
from http.server import BaseHTTPRequestHandler, ThreadingHTTPServer
from urllib.parse import parse_qsl, urlsplit

store, lock = {}, threading.Lock()
NUM = re.compile(r'-?(0|[1-9]\d*)(\.\d+)?$')


def novo_id():
    return '%dx%018d' % (time.time() * 1000, random.randrange(10 ** 18))


def valor(v):
    """Form fields arrive as text: yes/no fields become booleans, the rest stays as sent."""
    return v.lower() == 'true' if isinstance(v, str) and v.lower() in ('true', 'false') else v


def texto(v):
    return '' if v is None else ('true' if v else 'false') if isinstance(v, bool) else str(v).strip()


def igual(a, b):
    a, b = texto(a), texto(b)
    return a.lower() == b.lower() or (bool(NUM.match(a) and NUM.match(b)) and float(a) == float(b))


def compara(a, b):
    a, b = texto(a), texto(b)
    return (float(a) > float(b)) - (float(a) < float(b)) if NUM.match(a) and NUM.match(b) else (a > b) - (a < b)


def atende(obj, c):
    k, t, v = c.get('key'), c.get('constraint_type', 'equals'), c.get('value')
    a = obj.get(k)
    return {'equals': lambda: igual(a, v), 'not equal': lambda: not igual(a, v),
            'text contains': lambda: texto(v).lower() in texto(a).lower(),
            'not text contains': lambda: texto(v).lower() not in texto(a).lower(),
            'is_empty': lambda: texto(a) == '', 'is_not_empty': lambda: texto(a) != '',
            'greater than': lambda: compara(a, v) > 0, 'less than': lambda: compara(a, v) < 0,
            }.get(t, lambda: False)()


def campos(corpo):
    return corpo if isinstance(corpo, dict) else {}


def filtro_rest(query):
    """PostgREST filters: col=eq.value (also neq, gt, gte, lt, lte)."""
    ops = {'eq': lambda c: c == 0, 'neq': lambda c: c != 0, 'gt': lambda c: c > 0, 'gte': lambda c: c >= 0,
           'lt': lambda c: c < 0, 'lte': lambda c: c <= 0}
    conds = [(k, v.split('.', 1)) for k, v in query if k not in ('select', 'limit', 'order', 'offset')]
    return lambda o: all(op in ops and ops[op](0 if igual(o.get(k), val) else compara(o.get(k), val))
                         for k, (op, val) in conds)


class Api(BaseHTTPRequestHandler):
    protocol_version = 'HTTP/1.1'

    def log_message(self, *args):
        pass

    def responder(self, status, corpo=None, tipo='application/json'):
        dados = b'' if corpo is None else (corpo if isinstance(corpo, str) else json.dumps(corpo)).encode()
        self.send_response(status)
        if corpo is not None:
            self.send_header('Content-Type', tipo)
        self.send_header('Content-Length', str(len(dados)))
        self.end_headers()
        self.wfile.write(dados)

    def corpo(self):
        bruto = self.rfile.read(int(self.headers.get('Content-Length') or 0))
        tipo = self.headers.get('Content-Type', '')
        if 'multipart/form-data' in tipo:
            msg = email.parser.BytesParser(policy=email.policy.HTTP).parsebytes(
                b'Content-Type: ' + tipo.encode() + b'\r\n\r\n' + bruto)
            return {p.get_param('name', header='content-disposition'): valor(p.get_payload(decode=True).decode())
                    for p in msg.iter_parts()}
        if 'x-www-form-urlencoded' in tipo:
            return {k: valor(v) for k, v in parse_qsl(bruto.decode())}
        texto_ = bruto.decode()
        if 'json' in tipo and texto_.strip():
            return json.loads(texto_)
        return texto_

    def rota(self):
        url = urlsplit(self.path)
        partes = [p for p in url.path.split('/') if p]
        if partes[:1] == ['version-test']:
            partes = partes[1:]
        return partes, parse_qsl(url.query)

    def tratar(self, metodo):
        partes, query = self.rota()
        try:
            corpo = self.corpo() if metodo in ('POST', 'PATCH', 'PUT') else None
            with lock:
                if partes[:3] == ['api', '1.1', 'obj'] and len(partes) >= 4:
                    return self.objeto(metodo, partes[3], partes[4:], query, corpo)
                if partes[:3] == ['api', '1.1', 'wf'] and len(partes) == 4:
                    lista = store.setdefault('wf/' + partes[3], [])
                    if metodo == 'GET':
                        return self.responder(200, {'response': {'results': lista}})
                    lista.append(dict({k: valor(v) for k, v in query}, **campos(corpo)))
                    return self.responder(200, {'status': 'success', 'response': {}})
                if partes[:2] == ['rest', 'v1'] and len(partes) == 3:
                    return self.rest(metodo, partes[2], query, corpo)
            self.responder(404, {'status': 'NOT_FOUND', 'message': 'no such path'})
        except Exception as erro:  # a body it cannot read
            self.responder(400, {'status': 'error', 'message': str(erro)})

    def objeto(self, metodo, tipo, resto, query, corpo):
        lista = store.setdefault(tipo, [])
        if resto == ['bulk'] and metodo == 'POST':
            linhas = []
            for linha in filter(str.strip, corpo.splitlines()):
                try:
                    obj = dict(json.loads(linha), _id=novo_id())
                    lista.append(obj)
                    linhas.append(json.dumps({'status': 'success', 'id': obj['_id']}))
                except ValueError as erro:
                    linhas.append(json.dumps({'status': 'error', 'message': str(erro)}))
            return self.responder(200, '\n'.join(linhas), 'text/plain')
        if not resto:
            if metodo == 'GET':
                conds = json.loads(dict(query).get('constraints') or '[]')
                achados = [o for o in lista if all(atende(o, c) for c in conds)]
                return self.responder(200, {'response': {'cursor': 0, 'results': achados,
                                                         'count': len(achados), 'remaining': 0}})
            if metodo == 'POST':
                obj = dict({k: valor(v) for k, v in query if k != 'constraints'}, **campos(corpo))
                obj['_id'] = novo_id()
                lista.append(obj)
                return self.responder(201, {'status': 'success', 'id': obj['_id']})
        achado = [o for o in lista if o['_id'] == resto[0]] if len(resto) == 1 else []
        if not achado:
            return self.responder(404, {'statusCode': 404, 'body': {'status': 'MISSING_DATA', 'message': 'not found'}})
        obj = achado[0]
        if metodo == 'GET':
            return self.responder(200, {'response': obj})
        if metodo in ('PATCH', 'PUT'):
            if metodo == 'PUT':
                obj.clear()
                obj['_id'] = resto[0]
            obj.update({k: v for k, v in campos(corpo).items() if k != '_id'})
        if metodo == 'DELETE':
            lista.remove(obj)
        self.responder(204)

    def rest(self, metodo, tabela, query, corpo):
        if not self.headers.get('apikey'):
            return self.responder(401, {'message': 'No API key found in request'})
        lista = store.setdefault('rest/' + tabela, [])
        atende_ = filtro_rest(query)
        representa = 'return=representation' in (self.headers.get('Prefer') or '')
        if metodo == 'GET':
            q = dict(query)
            cols = [c.strip() for c in q.get('select', '*').split(',')]
            achados = [o if '*' in cols else {c: o.get(c) for c in cols} for o in lista if atende_(o)]
            return self.responder(200, achados[:int(q['limit'])] if 'limit' in q else achados)
        if metodo == 'POST':
            novos = [dict(o) for o in (corpo if isinstance(corpo, list) else [corpo])]
            for o in novos:
                o.setdefault('id', max([x.get('id') or 0 for x in lista if isinstance(x.get('id'), int)] + [0]) + 1)
                lista.append(o)
            return self.responder(201, novos if representa else None)
        achados = [o for o in lista if atende_(o)]
        for o in achados:
            if metodo == 'PATCH':
                o.update(campos(corpo))
            else:
                lista.remove(o)
        self.responder(200, achados) if representa else self.responder(204)

    def do_GET(self):
        self.tratar('GET')

    def do_POST(self):
        self.tratar('POST')

    def do_PATCH(self):
        self.tratar('PATCH')

    def do_PUT(self):
        self.tratar('PUT')

    def do_DELETE(self):
        self.tratar('DELETE')


if __name__ == '__main__':
    args = argparse.ArgumentParser()
    args.add_argument('--port', type=int, default=18080)
    ThreadingHTTPServer(('127.0.0.1', args.parse_args().port), Api).serve_forever()
