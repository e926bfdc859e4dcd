#!/usr/bin/env python3
"""Stand-in for the SMTP server the program sends mail through: a local sink.

It speaks enough SMTP for a mail client (EHLO/HELO, STARTTLS when given a certificate, AUTH PLAIN and
LOGIN, MAIL, RCPT, DATA, RSET, NOOP, QUIT), accepts any sender, recipient and login, and writes each
message it is given to a file of its own in the folder, with the envelope as the first two lines:
  X-Sink-From: <sender>
  X-Sink-To: <recipient>, ...
Usage: smtp_sink.py --dir FOLDER [--port 18025] [--cert CERT.pem --key KEY.pem]   (127.0.0.1 only)
"""
import argparse, itertools, os, socketserver, ssl, time

contador = itertools.count(1)


class Sessao(socketserver.BaseRequestHandler):
    def linha(self):
        dados = b''
        while not dados.endswith(b'\n'):
            parte = self.sock.recv(1)
            if not parte:
                raise ConnectionError
            dados += parte
        return dados.decode('utf-8', 'replace').rstrip('\r\n')

    def enviar(self, texto):
        self.sock.sendall((texto + '\r\n').encode())

    def handle(self):
        self.sock, de, para = self.request, '', []
        self.enviar('220 127.0.0.1 sink ready')
        try:
            while True:
                cmd = self.linha()
                verbo = cmd[:4].upper()
                if verbo in ('EHLO', 'HELO'):
                    extras = ['AUTH PLAIN LOGIN'] + (['STARTTLS'] if CONTEXTO and not isinstance(self.sock, ssl.SSLSocket) else [])
                    self.enviar('\r\n'.join(['250-127.0.0.1'] + ['250-' + e for e in extras[:-1]] + ['250 ' + extras[-1]]))
                elif verbo == 'STAR' and CONTEXTO:
                    self.enviar('220 go ahead')
                    self.sock = CONTEXTO.wrap_socket(self.sock, server_side=True)
                elif verbo == 'AUTH':
                    if cmd.split()[1].upper() == 'LOGIN':
                        for pergunta in ('VXNlcm5hbWU6', 'UGFzc3dvcmQ6'):
                            self.enviar('334 ' + pergunta)
                            self.linha()
                    elif len(cmd.split()) == 2:
                        self.enviar('334 ')
                        self.linha()
                    self.enviar('235 authenticated')
                elif verbo == 'MAIL':
                    de, para = cmd.split(':', 1)[1].strip(), []
                    self.enviar('250 ok')
                elif verbo == 'RCPT':
                    para.append(cmd.split(':', 1)[1].strip())
                    self.enviar('250 ok')
                elif verbo == 'DATA':
                    self.enviar('354 end with <CRLF>.<CRLF>')
                    corpo = []
                    while (l := self.linha()) != '.':
                        corpo.append(l[1:] if l.startswith('..') else l)
                    nome = os.path.join(PASTA, '%d-%d.eml' % (time.time() * 1000, next(contador)))
                    with open(nome + '.tmp', 'w', encoding='utf-8') as f:
                        f.write('X-Sink-From: %s\r\nX-Sink-To: %s\r\n' % (de, ', '.join(para)) + '\r\n'.join(corpo) + '\r\n')
                    os.replace(nome + '.tmp', nome)
                    self.enviar('250 queued')
                elif verbo == 'QUIT':
                    self.enviar('221 bye')
                    return
                else:  # RSET, NOOP and the rest
                    self.enviar('250 ok')
        except (ConnectionError, OSError, ssl.SSLError):
            pass


if __name__ == '__main__':
    a = argparse.ArgumentParser()
    a.add_argument('--dir', required=True)
    a.add_argument('--port', type=int, default=18025)
    a.add_argument('--cert')
    a.add_argument('--key')
    args = a.parse_args()
    PASTA = args.dir
    os.makedirs(PASTA, exist_ok=True)
    CONTEXTO = None
    if args.cert:
        CONTEXTO = ssl.SSLContext(ssl.PROTOCOL_TLS_SERVER)
        CONTEXTO.load_cert_chain(args.cert, args.key)
        # Mono's mail client offers TLS 1.0 unless the process asked for TLS 1.2.
        CONTEXTO.minimum_version = ssl.TLSVersion.TLSv1
        CONTEXTO.set_ciphers('DEFAULT:@SECLEVEL=0')
    socketserver.ThreadingTCPServer.allow_reuse_address = True
    socketserver.ThreadingTCPServer(('127.0.0.1', args.port), Sessao).serve_forever()
