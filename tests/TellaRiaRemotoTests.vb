Imports System.IO
Imports System.Net
Imports System.Net.Http
Imports System.Text
Imports Key.Entidades
Imports Loguin.Entidades
Imports MySql.Data.MySqlClient
Imports Newtonsoft.Json.Linq
Imports TellaRia
Imports Xunit

''' <summary>
''' TellaRia's remote side against this machine's stand-ins, which stubs/start.sh starts before the
''' tests run: MariaDB for the vendor's MySQL server (127.0.0.1:13306), stubs/AppApi for the app API and
''' Supabase (127.0.0.1:18080) and stubs/SmtpSink (127.0.0.1:18025, mail written to /tmp/stubs-smtp);
''' the STUB_* variables of start.sh change them. The part's settings are pointed at them here.
''' </summary>
Public Class TellaRiaRemotoTests

    Shared Function Env(nome As String, padrao As String) As String
        Return If(Environment.GetEnvironmentVariable(nome), padrao)
    End Function

    Shared ReadOnly Api As String = "http://127.0.0.1:" & Env("STUB_HTTP_PORT", "18080") & "/"
    Shared ReadOnly Cliente As New HttpClient
    Const Fornecedor As String = "17065710000100"

    ReadOnly sinc As New Sinc
    ReadOnly empresa As String = "emp" & Guid.NewGuid.ToString("N")  ' the company's id in the app, one per test
    ReadOnly cnpj As String = CStr(Now.Ticks Mod 100000000000000L).PadLeft(14, "1"c)

    Sub New()
        Dim ajustes = TellaRia.My.MySettings.Default
        For Each p As System.Configuration.SettingsProperty In ajustes.Properties
            If p.Name.StartsWith("Url_") Then ajustes(p.Name) = Api
        Next
        ajustes.SmtpHost = "127.0.0.1"
        ajustes.SmtpPorta = CInt(Env("STUB_SMTP_PORT", "18025"))
        ServicePointManager.ServerCertificateValidationCallback = Function(s, cert, cadeia, erros) cert.Subject = "CN=127.0.0.1"
        Sinc.ipservidorMYSQL = "127.0.0.1"
        Sinc.portansql = Env("STUB_MYSQL_PORT", "13306")
        Sinc.nomeBancodeDados = Env("STUB_MYSQL_DB", "sinc_join")
        Sinc.usuarioBancodeDados = Env("STUB_MYSQL_USER", "sinc")
        Sinc.senhaBancodeDados = Env("STUB_MYSQL_PASSWORD", "sinc")
        sinc.temInternet = True
        sinc.oIDdaEmpresaBubble = empresa
        sinc.usuario = New Key_Usuario With {.CUsuario = 1, .NUsuario = "TESTE", .CCLifor = 1}
        sinc.sngCliforCX = "1" : sinc.idCliforPadrao = 1 : sinc.nomePessoaPadrao = "EMPRESA"
    End Sub

#Region "Ajudantes"

    Shared Function Mysql(sql As String, ParamArray valores() As Object) As DataTable
        Using con As New MySqlConnection($"server=127.0.0.1;Port={Sinc.portansql};Database={Sinc.nomeBancodeDados};Uid={Sinc.usuarioBancodeDados};Pwd={Sinc.senhaBancodeDados}")
            con.Open()
            Using cmd As New MySqlCommand(sql, con), da As New MySqlDataAdapter(cmd)
                For i = 0 To valores.Length - 1
                    cmd.Parameters.AddWithValue("@p" & i, valores(i))
                Next
                Dim dt As New DataTable
                da.Fill(dt)
                Return dt
            End Using
        End Using
    End Function

    Shared Function Local(sql As String) As DataTable
        If sql.StartsWith("SELECT") Then Return Loguin.DAL.ComandoSimples.Consultar(sql)
        Loguin.DAL.ComandoSimples.Executar(sql)
        Return Nothing
    End Function

    ''' <summary>Creates an object in the app stand-in, as the app would, and returns its id.</summary>
    Shared Function NoApp(tipo As String, campos As Object) As String
        Dim r = Cliente.PostAsync(Api & "api/1.1/obj/" & tipo, New StringContent(JObject.FromObject(campos).ToString, Encoding.UTF8, "application/json")).Result
        Return JObject.Parse(r.Content.ReadAsStringAsync.Result)("id").ToString
    End Function

    ''' <summary>The app's objects of a type whose field equals the value (by default, this test's company).</summary>
    Function DoApp(tipo As String, Optional campo As String = "empresa", Optional valor As String = Nothing) As JArray
        Dim filtro As New JArray(New JObject From {{"key", campo}, {"constraint_type", "equals"}, {"value", If(valor, empresa)}})
        Return JObject.Parse(Cliente.GetStringAsync(Api & "api/1.1/obj/" & tipo & "?constraints=" & Uri.EscapeDataString(filtro.ToString)).Result)("response")("results")
    End Function

    Shared Function Objeto(tipo As String, id As String) As JObject
        Dim r = Cliente.GetAsync(Api & "api/1.1/obj/" & tipo & "/" & id).Result
        Return If(r.IsSuccessStatusCode, JObject.Parse(r.Content.ReadAsStringAsync.Result)("response"), Nothing)
    End Function

    ''' <summary>Waits (20 s at most) for what an Async Sub of Sinc does in the background.</summary>
    Shared Function Espera(condicao As Func(Of Boolean)) As Boolean
        Dim limite = Now.AddSeconds(20)
        Do Until condicao() OrElse Now > limite
            Threading.Thread.Sleep(200)
        Loop
        Return condicao()
    End Function

    ''' <summary>The text of the mail the SMTP sink received for this address.</summary>
    Shared Function Correio(para As String) As String
        Dim pasta = Env("STUB_SMTP_DIR", "/tmp/stubs-smtp")
        Dim achado As String = Nothing
        Espera(Function()
                   achado = Directory.GetFiles(pasta, "*.eml").Select(Function(f) File.ReadAllText(f)).FirstOrDefault(Function(t) t.Contains(para))
                   Return achado IsNot Nothing
               End Function)
        If achado Is Nothing OrElse Not achado.Contains("Content-Transfer-Encoding: base64") Then Return achado
        Dim partes = achado.Split({vbCrLf & vbCrLf}, 2, StringSplitOptions.None)
        Return partes(0) & vbCrLf & Encoding.UTF8.GetString(Convert.FromBase64String(partes(1).Replace(vbCrLf, "")))
    End Function

#End Region

    <Fact>
    Async Function SupabaseInsereConsultaEAtualiza() As Task
        Dim supabase As New SupabaseHttpClient(Api, "chave-de-teste")
        Assert.False(Await supabase.RegistroExiste("empresas", "cnpj", cnpj))
        Assert.True(Await supabase.Inserir("empresas", New Empresa_spb With {.cnpj = cnpj, .nome = "Loja", .status = "Ativa", .versao_app_cliente = "1.0"}))
        Assert.True(Await supabase.RegistroExiste("empresas", "cnpj", cnpj))
        Assert.True(Await supabase.Atualizar("empresas", "cnpj", cnpj, New With {.status = "Bloqueada"}))
        Assert.Equal("Bloqueada", (Await supabase.ConsultarRegistro(Of Empresa_spb)("empresas", "cnpj", cnpj)).status)
        Assert.True(Await supabase.Inserir("empresas", New Empresa_spb With {.cnpj = Fornecedor, .versao_app_cliente = "2.0"}))
        Assert.True(Await supabase.RegistroExiste("empresas", "cnpj", Fornecedor))
        Assert.Equal("2.0", SupabaseHttpClient.versao_app_server)
    End Function

    <Fact>
    Async Function EmpresaNovaECadastradaNoApp() As Task
        sinc.DadosEmpresaLogada = New Key_Empresa With {.CGC = cnpj, .UF = "MT", .NEmpr = "Loja Nova", .Fant = "Loja", .Cid = "Cuiaba", .email = "loja@cliente.example", .Fone = "65999990000"}
        TellaRia.My.MySettings.Default("Url_app_obralin") = Api & "fora/"  ' the app refuses the new company
        Assert.False(Await sinc.VerificaEmpresa_ExxisteAsync(cnpj))
        TellaRia.My.MySettings.Default("Url_app_obralin") = Api
        Assert.True(Await sinc.VerificaEmpresa_ExxisteAsync(cnpj))
        Dim criada = DoApp("empresa", "cnpj_cpf", cnpj)
        Assert.Single(criada)
        Assert.Equal("Loja Nova", criada(0)("nome").ToString)
        Assert.Equal("erp_basico", criada(0)("plano").ToString)
    End Function

    <Fact>
    Async Function EmpresaDoAppCarregaPlano() As Task
        Dim id = NoApp("empresa", New With {.cnpj_cpf = cnpj, .ativa = True, .usaoapp = True, .valormensal = 99.9, .pix = "pix@loja.example", .sinc_pessoas = True,
            .sinc_receber_recebidas = True, .sinc_pagar_pagas = False, .carencia = 0, .forcar_upgrade_local = False, .xml_contator = True, .email_contador = "contador@loja.example"})
        Assert.True(Await sinc.VerificaEmpresa_ExxisteAsync(cnpj))
        Assert.Equal(id, sinc.oIDdaEmpresaBubble)
        Assert.True(sinc.sinc_pessoas)
        Assert.False(sinc.sinc_pagar_pagas)
        Assert.Equal("pix@loja.example", Sinc.pix)
    End Function

    <Fact>
    Async Function UsuarioPedeEConsultaSincronismo() As Task
        Await sinc.AdicionaUser_Sinc("ANA", empresa)
        Dim chamadas = JObject.Parse(Cliente.GetStringAsync(Api & "api/1.1/wf/user_sinc").Result)("response")("results")
        Assert.Contains(chamadas, Function(c) c("user_join").ToString = "ANA" AndAlso c("empresa").ToString = empresa)
        NoApp("users_erp", New With {.user_join = "ANA", .empresa = empresa, .pode_sincr = True})
        NoApp("users_erp", New With {.user_join = "BIA", .empresa = empresa, .pode_sincr = False})
        Assert.True(Await sinc.VerseoUsuario_podeSinc("ANA"))
        Assert.False(Await sinc.VerseoUsuario_podeSinc("BIA"))
        Assert.False(Await sinc.VerseoUsuario_podeSinc("CAIO"))
    End Function

    <Fact>
    Async Function BandeirasDaEmpresaSaoAtualizadasNoApp() As Task
        sinc.oIDdaEmpresaBubble = NoApp("empresa", New With {.cnpj_cpf = cnpj, .xml_contator = True, .forcar_upgrade_local = True, .sincronizando = False})
        Await sinc.Atualizo_xml_contatorFalse()
        Await sinc.Atualizo_UpgradeFalse()
        Await sinc.Atualizo_Sincronizando(True, "ANA")
        Dim registro = Objeto("empresa", sinc.oIDdaEmpresaBubble)
        Assert.False(CBool(registro("xml_contator")))
        Assert.False(CBool(registro("forcar_upgrade_local")))
        Assert.True(CBool(registro("sincronizando")))
        Assert.Equal("ANA", registro("user_sincronizando").ToString)
    End Function

    <Fact>
    Async Function ContaAReceberEAchadaEAtualizadaNoApp() As Task
        Dim id = NoApp("areceber_erp", New With {.id_areceber = 7, .empresa = empresa, .documento = "D7", .saldo = 10})
        Dim dt As New DataTable
        For Each c In {"id_areceber", "_idBuuble", "documento", "saldo", "valor", "nome_cliente"}
            dt.Columns.Add(c)
        Next
        dt.Rows.Add(7, "", "D7", "25,5", "30", "ANA")
        Await sinc.AtualizarContasAReceber(dt)
        Dim registro = Objeto("areceber_erp", id)
        Assert.Equal("25.5", registro("saldo").ToString)
        Assert.Equal("ANA", registro("nome_cliente").ToString)
    End Function

    <Fact>
    Async Function ContaAPagarEApagadaNoApp() As Task
        Dim id = NoApp("apagar_erp", New With {.id_areceber = 9, .empresa = empresa, .documento = "P9"})
        Dim outra = NoApp("apagar_erp", New With {.id_areceber = 9, .empresa = "outra" & empresa, .documento = "P9"})
        Await sinc.Deletar_ApagarporID(9)
        Assert.Null(Objeto("apagar_erp", id))
        Assert.NotNull(Objeto("apagar_erp", outra))
    End Function

    <Fact>
    Async Function ContaAReceberApagadaSaiDaFilaDoMysql() As Task
        Dim id = NoApp("areceber_erp", New With {.id_areceber = 8, .empresa = empresa, .documento = "D8"})
        Mysql("INSERT INTO sinc_areceber_baixa (empresa, id_bubble, id_areceber, forma_rec, valor) VALUES (@p0, @p1, 8, 'CAIXA', 5)", empresa, id)
        Await sinc.Deletar_AreceberporID(8, "", True)
        Assert.Null(Objeto("areceber_erp", id))
        Assert.Equal(0, Mysql("SELECT * FROM sinc_areceber_baixa WHERE empresa = @p0", empresa).Rows.Count)
    End Function

    <Fact>
    Sub CobrancaPixTemPayloadECrc()
        sinc.DadosEmpresaLogada = New Key_Empresa With {.NEmpr = "Nortevale Software Ltda", .Cid = "Cuiabá"}
        Assert.True(sinc.GerarCobrancaPIX("cobranca@nortevale.example", 150.5))
        Assert.Equal("00020126480014br.gov.bcb.pix0126cobranca@nortevale.example5204000053039865406150.505802BR5923NORTEVALE SOFTWARE LTDA6006CUIABA62070503***63048F28", Sinc._stringToQrCode_)
        Assert.Equal(&H89, Sinc.qrCodePixPng(0))  ' a PNG image
        Assert.False(sinc.GerarCobrancaPIX("", 10))
    End Sub

    <Fact>
    Async Function EmailDeParcelaVencidaChegaAoSink() As Task
        Dim email = empresa & "@cliente.example"
        Mysql("INSERT INTO empresa_cliente (cnpj_cpf_cliente, email) VALUES (@p0, @p1)", cnpj, email)
        Await sinc.ObterDadosMysql_Verifico_se_Empresa_EstaCadastrada_Async(cnpj)
        sinc.DadosEmpresaLogada = New Key_Empresa With {.NEmpr = "Nortevale", .Cid = "Cuiaba"}
        sinc.GerarCobrancaPIX("cobranca@nortevale.example", 150.5)
        Sinc._textParcelas_ = "Parcela Vencida desde : 01/02/2024"
        Sinc._somarCampoPIX_ = 150.5
        Await sinc.EnviarEmailParcelasJoin(7, "", True)
        Dim mensagem = Correio("To: " & email)
        Assert.Contains("Parcela Vencida desde : 01/02/2024", mensagem)
        Assert.Contains(Sinc._stringToQrCode_, mensagem)
    End Function

    <Fact>
    Async Function SincronismoPesadoEnviaImportaEBaixa() As Task
        Using banco As New BancoDeTeste
            Await sinc.CriarCamposSincNasTabelas()
            Local("INSERT INTO PRODUTO (CProd, NProd, Fisico, Fiscal, NCM, Original, [Lock], Venda, Ref, NHabil, SINC) VALUES (1, 'PARAFUSO', 10, 10, '7318', 'P1', False, 2.5, 'R1', False, False)")
            Local("INSERT INTO CX_CONTA (CConta, NConta, Natu, SINC) VALUES (1, 'VENDAS', 'C', False)")
            Local("INSERT INTO CLIFOR (CCliFor, NCliFor, Fant, CGC, CPF, SINC) VALUES (1, 'ANA', 'ANA', '" & cnpj & "', '', False)")
            For Each doc In {"V1", "V2"}
                Local("INSERT INTO ARECEBER (CCliFor, NCliFor, CConta, Doc, TDoc, Forma, DEmis, DMov, DVenc, Valor, Saldo, SINC) VALUES (1, 'ANA [" & doc & "]', 1, '" & doc & "', 'BOL', 160, #06/01/2030#, #06/01/2030#, #06/30/2030#, 100, 100, False)")
            Next
            Dim v1 = Local("SELECT ID FROM ARECEBER WHERE Doc = 'V1'").Rows(0)("ID")
            Mysql("INSERT INTO sinc_areceber_baixa (empresa, id_bubble, id_areceber, forma_rec, data, valor, `desc`, juros) VALUES (@p0, 'baixa1', @p1, 'CAIXA', NOW(), 100, 0, 0)", empresa, v1)
            NoApp("pessoas", New With {.empresa = empresa, .sinc_no_servidor = True, .nclifor = "BIA", .fant = "BIA", .cpf_cnpj = "", .cidade = "", .uf = "", .bairro = "", .endereco = ""})
            NoApp("areceber_erp", New With {.empresa = empresa, .sinc_no_servidor = True, .codigo_cliente = 1, .codigo_contagerencial = 1, .nome_cliente = "ANA", .documento = "APP1",
                .tipo_doc = "BOL", .saldo = "75.40", .emissao = "2030-06-01", .vencimento = "2030-06-30", .descricao_contagerencial = "VENDAS", .observacao = ""})
            NoApp("apagar_erp", New With {.empresa = empresa, .sinc_no_servidor = True, .codigo_cliente = 1, .codigo_contagerencial = 1, .nome_cliente = "ANA", .documento = "APP2",
                .tipo_doc = "BOL", .saldo = "30.25", .emissao = "2030-06-01", .vencimento = "2030-06-30", .descricao_contagerencial = "VENDAS", .observacao = ""})
            sinc.DadosEmpresaLogada = New Key_Empresa With {.CGC = cnpj}
            sinc.sinc_vendas = True : sinc.sinc_pessoas = True : sinc.sinc_receber_recebidas = True : sinc.sinc_pagar_pagas = True

            Assert.True(Await sinc.SincronismoPesado())

            Assert.Equal(1, Mysql("SELECT * FROM produto WHERE empresa = @p0", cnpj).Rows.Count)
            Assert.Equal(1, Mysql("SELECT * FROM plano_de_contas WHERE empresa = @p0", cnpj).Rows.Count)
            Assert.Equal(1, Mysql("SELECT * FROM pessoas WHERE empresa = @p0", cnpj).Rows.Count)
            Assert.Equal(0, Local("SELECT CProd FROM PRODUTO WHERE SINC = False").Rows.Count)
            Assert.Contains(DoApp("areceber_erp"), Function(o) o("documento").ToString = "V2" AndAlso o("nome_cliente").ToString = "ANA [V2]")
            Assert.Equal(1, Local("SELECT CCliFor FROM CLIFOR WHERE NCliFor = 'BIA'").Rows.Count)
            Assert.Equal(75.4, CDbl(Local("SELECT Valor FROM ARECEBER WHERE Doc = 'APP1'").Rows(0)("Valor")))
            Assert.Equal(30.25, CDbl(Local("SELECT Saldo FROM APAGAR WHERE Doc = 'APP2'").Rows(0)("Saldo")))
            Assert.Equal(0, Local("SELECT ID FROM ARECEBER WHERE Doc = 'V1'").Rows.Count)
            Assert.Equal(1, Local("SELECT ID FROM CX_RECEBIDAS WHERE Doc = 'V1'").Rows.Count)
            Assert.True(Espera(Function() Mysql("SELECT * FROM sinc_areceber_baixa WHERE empresa = @p0", empresa).Rows.Count = 0))

            ' A payable that was not in the batch sent stays unsynchronized.
            For Each doc In {"P1", "P2"}
                Local("INSERT INTO APAGAR (DVenc, DEmis, DMov, CCliFor, CConta, Doc, Valor, Saldo, Sinc) VALUES (#06/30/2030#, #06/01/2030#, #06/01/2030#, 1, 1, '" & doc & "', 10, 10, False)")
            Next
            Await sinc.Adiciona_APagar_BULK(Local("SELECT ID AS id_areceber, Doc AS documento FROM APAGAR WHERE Doc = 'P1'"))
            Assert.True(sinc.retornoBulk)
            Assert.Equal({"P2"}, Local("SELECT Doc FROM APAGAR WHERE Sinc = False").Rows.Cast(Of DataRow).Select(Function(r) r("Doc").ToString))
        End Using
    End Function

    <Fact>
    Async Function FilaDeBaixasSaiAntesDeASincSeguir() As Task
        Using banco As New BancoDeTeste
            For Each doc In {"V1", "V2"}
                Local("INSERT INTO ARECEBER (CCliFor, NCliFor, CConta, Doc, DEmis, DMov, DVenc, Valor, Saldo) VALUES (1, 'ANA', 1, '" & doc & "', #06/01/2030#, #06/01/2030#, #06/30/2030#, 100, 100)")
                Mysql("INSERT INTO sinc_areceber_baixa (empresa, id_bubble, id_areceber, forma_rec, data, valor, `desc`, juros) VALUES (@p0, @p1, @p2, 'CAIXA', NOW(), 100, 0, 0)", empresa, "baixa" & doc, Local("SELECT ID FROM ARECEBER WHERE Doc = '" & doc & "'").Rows(0)("ID"))
            Next

            Await sinc.ObterDadosMysqlAreceber_Async(empresa)

            Assert.Equal(0, Mysql("SELECT * FROM sinc_areceber_baixa WHERE empresa = @p0", empresa).Rows.Count)
            Assert.Equal(2, Local("SELECT ID FROM CX_RECEBIDAS").Rows.Count)

            ' The queue's cleanup after the server was down once, and with a local lookup that fails
            Dim fila As New DataTable
            fila.Columns.Add("id_areceber", GetType(Integer)) : fila.Columns.Add("id_bubble")
            fila.Rows.Add(99, NoApp("areceber_erp", New With {.id_areceber = 99, .empresa = empresa}))
            Sinc.portansql = "1"
            Await sinc.Deletar_AreceberBubbleMysql(fila)
            Assert.False(sinc.tonomeiodeumaconversacombubble)
            Sinc.portansql = Env("STUB_MYSQL_PORT", "13306")
            Await sinc.Deletar_AreceberBubbleMysql(fila)
            Assert.Null(Objeto("areceber_erp", fila.Rows(0)("id_bubble")))
            fila.Rows(0)("id_bubble") = NoApp("areceber_erp", New With {.id_areceber = 99, .empresa = empresa})
            Local("DROP TABLE ARECEBER")
            Await sinc.Deletar_AreceberBubbleMysql(fila)
            Assert.NotNull(Objeto("areceber_erp", fila.Rows(0)("id_bubble")))
        End Using
    End Function

    <Fact>
    Async Function PagamentoEmDinheiroNoAppEntraNoCaixa() As Task
        Using banco As New BancoDeTeste
            Await sinc.CriarCamposSincNasTabelas()
            Dim paga = NoApp("pagas_erp", New With {.empresa = empresa, .documento = "PG1", .codigo_cliente = "1", .nome_cliente = "ANA", .codigo_contagerencial = "1",
                .tipo_doc = "DIN", .pagamento = "2030-06-01", .valor = 30, .vpago = 30, .aorigem2 = "", .ccusto = "0"})
            Mysql("INSERT INTO sinc_lancar_pagas (empresa, id_bubble) VALUES (@p0, @p1)", empresa, paga)
            sinc.DadosEmpresaLogada = New Key_Empresa With {.CGC = cnpj}

            Assert.True(Await sinc.SincronismoPesado())

            Assert.Equal(1, Local("SELECT ID FROM CX_PAGAS WHERE Doc = 'PG1'").Rows.Count)
            Assert.Equal(30.0, CDbl(Local("SELECT Debito FROM CX_CAIXA WHERE Doc = 'PG1'").Rows(0)("Debito")))
            Assert.Equal(0, Mysql("SELECT * FROM sinc_lancar_pagas WHERE empresa = @p0", empresa).Rows.Count)
        End Using
    End Function

    <Fact>
    Async Function ContaDoAppEntraNumSincNovo() As Task
        Using banco As New BancoDeTeste
            Await sinc.CriarCamposSincNasTabelas()
            Dim id = NoApp("apagar_erp", New With {.empresa = empresa, .documento = "N1", .sinc_no_servidor = True})
            Assert.True(Await New Sinc With {.temInternet = True}.AdicionaApagarSINC("INSERT INTO APAGAR (DVenc, DEmis, DMov, CCliFor, CConta, Doc, Valor, Saldo, Sinc) VALUES (#06/30/2030#, #06/01/2030#, #06/01/2030#, 1, 1, 'N1', 10, 10, True)", True, "N1", "N1", id))
            Assert.Equal(1, Local("SELECT ID FROM APAGAR WHERE Doc = 'N1'").Rows.Count)
        End Using
    End Function

    <Fact>
    Async Function SaldosSobemParaOApp() As Task
        Using banco As New BancoDeTeste
            Await sinc.CriarCamposSincNasTabelas()
            Local("INSERT INTO Bco (CBco, NBco, CCor, digCC) VALUES (1, 'BANCO', '1234', '5')")
            Local("INSERT INTO CX_BANCO (CBco, Doc, DMov, DEmis, DVenc, DComp, Natu, Credito, Debito, Valor, Desab) VALUES (1, 'D1', #06/01/2024#, #06/01/2024#, #06/01/2024#, #06/01/2024#, 'C', 80, 0, 80, False)")
            Dim conta = NoApp("contas", New With {.empresa = empresa, .conta = "1234-5"})
            Dim transferencia = NoApp("movimenta_saldo", New With {.empresa = empresa, .dtcpmp = "2024-06-03", .valor = "40", .conta_sair = "1234-5", .conta_entrar = ""})
            sinc.DadosEmpresaLogada = New Key_Empresa With {.CGC = cnpj}
            sinc.sinc_pagar_pagas = True

            Assert.True(Await sinc.SincronismoPesado())

            Assert.True(Espera(Function() DoApp("saldos").Count = 1 AndAlso Objeto("contas", conta)("saldo_conciliado") IsNot Nothing))
            Assert.Equal(80.0, CDbl(Objeto("contas", conta)("saldo_conciliado").ToString), 2)
            Assert.True(Espera(Function() Objeto("movimenta_saldo", transferencia) Is Nothing))
            Assert.Equal(40.0, CDbl(Local("SELECT Debito FROM CX_BANCO WHERE Natu = 'D' AND CBco = 1").Rows(0)("Debito")))
        End Using
    End Function

    <Fact>
    Async Function CobrancaDoFornecedorBloqueiaClienteComPix() As Task
        Using banco As New BancoDeTeste
            Local("INSERT INTO CLIFOR (CCliFor, NCliFor, Fant, CGC, CPF, fone1, email) VALUES (5, 'LOJA ATRASADA', 'LOJA', '" & cnpj & "', '', '6533334444', 'loja@cliente.example')")
            Local("INSERT INTO ARECEBER (CCliFor, NCliFor, CConta, Doc, DEmis, DMov, DVenc, Valor, Saldo) VALUES (5, 'LOJA ATRASADA', 1, 'M1', Now(), Now(), #" & Today.AddDays(-10).ToString("MM\/dd\/yyyy") & "#, 200, 200)")
            sinc.DadosEmpresaLogada = New Key_Empresa With {.CGC = Fornecedor, .NEmpr = "NORTEVALE SOFTWARE", .Cid = "CUIABA"}
            Sinc.pix = "cobranca@nortevale.example"

            Assert.True(Await sinc.Atualiza_Cliente_PeloContasAReceberdoJOIN_Async(False))

            Assert.Equal(1, Mysql("SELECT * FROM empresa_cliente WHERE cnpj_cpf_cliente = @p0", Fornecedor).Rows.Count)
            Dim cliente = Mysql("SELECT * FROM empresa_cliente WHERE cnpj_cpf_cliente = @p0", cnpj).Rows(0)
            Assert.Equal("Bloqueada", cliente("status"))
            Assert.False(CBool(cliente("ativa")))
            Assert.Equal(1, CInt(cliente("contavencidas")))
            Assert.StartsWith("00020126", cliente("qrcode_pix").ToString)
            Assert.Contains("0126cobranca@nortevale.example5204000053039865406200.00", cliente("qrcode_pix").ToString)
        End Using
    End Function

    <Fact>
    Async Function CobrancaSemServidorMysqlDevolveFalse() As Task
        Sinc.portansql = "1"  ' nothing listens there: the connection is refused
        sinc.DadosEmpresaLogada = New Key_Empresa With {.CGC = cnpj}
        Assert.False(Await sinc.Atualiza_Cliente_PeloContasAReceberdoJOIN_Async(False))
        Assert.True(sinc.tosemConexaoComServidorMysql)
    End Function

End Class
