-- Rows of the installer's template database (DEBUG\DADOS\BANCO.mdb in Join.zip) besides the schema:
-- cities with their IBGE codes, and the address of the vendor's MySQL server (KEY_SYS 1208 and 1209).
INSERT INTO CLI_IBGE (CUF, NUF, Estado, CCid, NCid) VALUES ('51', 'MT', 'MATO GROSSO', '5103403', 'CUIABA');
INSERT INTO CLI_IBGE (CUF, NUF, Estado, CCid, NCid) VALUES ('51', 'MT', 'MATO GROSSO', '5108402', 'VARZEA GRANDE');
INSERT INTO CLI_IBGE (CUF, NUF, Estado, CCid, NCid) VALUES ('51', 'MT', 'MATO GROSSO', '5107602', 'RONDONOPOLIS');
INSERT INTO CLI_IBGE (CUF, NUF, Estado, CCid, NCid) VALUES ('35', 'SP', 'SAO PAULO', '3550308', 'SAO PAULO');
INSERT INTO KEY_SYS (Chave, Nome, Valor, Desab) VALUES (1208, 'IP MYSQL', '127.0.0.1', 0);
INSERT INTO KEY_SYS (Chave, Nome, Valor, Desab) VALUES (1209, 'PORTA MYSQL', '13306', 0);
