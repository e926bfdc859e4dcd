-- Tables of the vendor's MySQL server that TellaRia's Sinc reads and writes; only the columns the
-- code uses. Loaded by stubs/start.sh into the stand-in MariaDB.

-- Bulk copies (MySqlBulkCopy maps the uploaded columns by position, so the column order below is
-- the order of the SELECTs in SincronismoPesado).
CREATE TABLE IF NOT EXISTS produto (
  codigo INT, descricao VARCHAR(255), empresa VARCHAR(20), estoque_fisico DOUBLE, estoque_fiscal DOUBLE,
  ncm VARCHAR(20), original VARCHAR(60), ativo TINYINT(1), preco_venda DOUBLE, referencia VARCHAR(60)
);

CREATE TABLE IF NOT EXISTS plano_de_contas (
  cconta INT, nconta VARCHAR(255), natu VARCHAR(10), empresa VARCHAR(20)
);

CREATE TABLE IF NOT EXISTS pessoas (
  cclifor INT, bairro VARCHAR(100), cidade VARCHAR(100), cpf_cnpj VARCHAR(20), endereco VARCHAR(255),
  fant VARCHAR(255), fone1 VARCHAR(30), fone2 VARCHAR(30), fone3 VARCHAR(30), ie VARCHAR(30), rg VARCHAR(30),
  nclifor VARCHAR(255), uf VARCHAR(2), empresa VARCHAR(20)
);

-- Settlements made in the app, waiting to be applied to the local receivables / payables.
CREATE TABLE IF NOT EXISTS sinc_areceber_baixa (
  id INT AUTO_INCREMENT PRIMARY KEY, empresa VARCHAR(64), id_bubble VARCHAR(64), id_areceber INT,
  forma_rec VARCHAR(60), data DATETIME, valor DOUBLE, `desc` DOUBLE, juros DOUBLE,
  conta VARCHAR(40), banco VARCHAR(60), dcomp DATETIME, ccusto INT, ncusto VARCHAR(100)
);

CREATE TABLE IF NOT EXISTS sinc_apagar_baixa LIKE sinc_areceber_baixa;

-- Payments entered in the app with no local payable ("avulso"), waiting to be posted.
CREATE TABLE IF NOT EXISTS sinc_lancar_pagas (
  id INT AUTO_INCREMENT PRIMARY KEY, empresa VARCHAR(64), id_bubble VARCHAR(64),
  em_lancamento TINYINT(1) NOT NULL DEFAULT 0
);

-- The vendor's registry of client companies (licence plan, billing state, sync flags).
CREATE TABLE IF NOT EXISTS empresa_cliente (
  id INT AUTO_INCREMENT PRIMARY KEY, cnpj_cpf_cliente VARCHAR(20) NOT NULL UNIQUE,
  oIDdaEmpresaBubble VARCHAR(64) NOT NULL DEFAULT '', nome VARCHAR(255), apelido VARCHAR(255),
  valor_mensal DOUBLE NOT NULL DEFAULT 0, sincronizando TINYINT(1) NOT NULL DEFAULT 0, chave_pix VARCHAR(255),
  ativa TINYINT(1) NOT NULL DEFAULT 0, ultimoacesso VARCHAR(30), versao_pc VARCHAR(255),
  usaapp TINYINT(1) NOT NULL DEFAULT 0, sinc_financeiro TINYINT(1) NOT NULL DEFAULT 0,
  sinc_cadastros TINYINT(1) NOT NULL DEFAULT 0, sinc_vendas TINYINT(1) NOT NULL DEFAULT 0,
  trial TINYINT(1) NOT NULL DEFAULT 0, usuario_pode_sinc TEXT, qrcode_pix TEXT, situacao TEXT,
  status VARCHAR(30), versao_app_cliente VARCHAR(30), data_cadastro VARCHAR(30), origem VARCHAR(30),
  telefone VARCHAR(30), email VARCHAR(255), contavencidas INT NOT NULL DEFAULT 0
);
