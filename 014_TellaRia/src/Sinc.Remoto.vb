Imports System.Net.Http
Imports System.Text
Imports MySql.Data.MySqlClient
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports QRCoder

''' <summary>
''' The remote side of the synchroniser that its other files call: the vendor's MySQL server (client
''' registry, settlement queues, payments queue), lookups of receivables and payables in the app, the
''' transfers between accounts made in the app, the PIX charge and the billing e-mails.
''' </summary>
Partial Public Class Sinc

    ''' <summary>PNG image of the QR code of the last charge GerarCobrancaPIX built.</summary>
    Public Shared qrCodePixPng As Byte()

#Region "MySQL do fornecedor"

    ''' <summary>
    ''' Runs one statement on the vendor's MySQL server, opened as the rest of the class opens it.
    ''' Values go as @name parameters (pairs of name and value). A SELECT returns its rows; any other
    ''' statement returns Nothing. Whether the server answered is kept in tosemConexaoComServidorMysql.
    ''' </summary>
    Private Async Function ExecutaMysqlAsync(sql As String, ParamArray valores() As Object) As Task(Of DataTable)
        Using con As New MySqlConnection("server=" & ipservidorMYSQL & ";Port=" & portansql & ";Database=" & nomeBancodeDados & ";Uid=" & usuarioBancodeDados & ";Pwd=" & senhaBancodeDados & ";AllowUserVariables=True;connection timeout=" & tempoparaEsperarConexaoMysql)
            Try
                Await con.OpenAsync()
            Catch
                tosemConexaoComServidorMysql = True
                Throw
            End Try
            tosemConexaoComServidorMysql = False
            Using cmd As New MySqlCommand(sql, con)
                For i = 0 To valores.Length - 2 Step 2
                    cmd.Parameters.AddWithValue(CStr(valores(i)), valores(i + 1))
                Next
                If Not sql.TrimStart.StartsWith("SELECT", StringComparison.OrdinalIgnoreCase) Then
                    Await cmd.ExecuteNonQueryAsync()
                    Return Nothing
                End If
                Dim dt As New DataTable
                Using da As New MySqlDataAdapter(cmd)
                    da.Fill(dt)
                End Using
                Return dt
            End Using
        End Using
    End Function

    Private Sub RegistraErro(rotina As String, ex As Exception)
        _log = New Key.LOG.KeyLog
        Wait.BLL.Wait.Close()
        msgLog = "Erro no processo " & vbNewLine & ex.Message & vbNewLine & ex.StackTrace & "|" & Environment.UserName & "|" & FormatDateTime(Date.Now, Microsoft.VisualBasic.DateFormat.GeneralDate)
        _log.Log("C:\JOIN\LOG\", msgLog, "Erros " & rotina & " SINC")
        _log = Nothing
    End Sub

    ''' <summary>The client's record in the vendor's registry; Nothing when the server can't be reached.</summary>
    Private Async Function LerCadastroClienteAsync(cnpj As String) As Task(Of DataTable)
        Try
            Return Await ExecutaMysqlAsync("SELECT * FROM empresa_cliente WHERE cnpj_cpf_cliente = @cnpj", "@cnpj", cnpj)
        Catch ex As Exception
            RegistraErro("ObterDadosMysql_Verifico_se_Empresa_EstaCadastrada_Async", ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>Fills dtDadosClienteMysql with the registry record of the company of this CNPJ/CPF.</summary>
    Public Async Function ObterDadosMysql_Verifico_se_Empresa_EstaCadastrada_Async(cnpj As String) As Task
        Sinc.dtDadosClienteMysql = Await LerCadastroClienteAsync(cnpj)
    End Function

    ''' <summary>Fills dtDadosClienteMysql_JOIN with the registry record of the vendor's own company.</summary>
    Public Async Function ObterDadosMysql_Verifico_se_Empresa_EstaCadastrada_JOIN_Async(cnpj As String) As Task
        Sinc.dtDadosClienteMysql_JOIN = Await LerCadastroClienteAsync(cnpj)
    End Function

    ''' <summary>Adds a company to the vendor's registry. A failure is logged and thrown to the caller.</summary>
    Public Async Function IncluirDadosMysql_EMPRESA_cliente_Async(oIDdaEmpresaBubble As String, cnpj_cpf_cliente As String, nome As String, apelido As String, valor_mensal As Double, sincronizando As Boolean, chave_pix As String, ativa As Boolean, ultimoacesso As String, versao_pc As String, usaapp As Boolean, sinc_financeiro As Boolean, sinc_cadastros As Boolean, sinc_vendas As Boolean, trial As Boolean, usuario_pode_sinc As String, status As String, situacao As String, versao_app_cliente As String, data_cadastro As String, origem As String, telefone As String, email As String) As Task
        Try
            Await ExecutaMysqlAsync("INSERT INTO empresa_cliente (oIDdaEmpresaBubble, cnpj_cpf_cliente, nome, apelido, valor_mensal, sincronizando, chave_pix, ativa, ultimoacesso, versao_pc, usaapp, sinc_financeiro, sinc_cadastros, sinc_vendas, trial, usuario_pode_sinc, status, situacao, versao_app_cliente, data_cadastro, origem, telefone, email) VALUES (@id, @cnpj, @nome, @apelido, @valor, @sinc, @pix, @ativa, @acesso, @pc, @app, @fin, @cad, @ven, @trial, @usu, @status, @situacao, @versao, @data, @origem, @fone, @email)",
                "@id", oIDdaEmpresaBubble, "@cnpj", cnpj_cpf_cliente, "@nome", nome, "@apelido", apelido, "@valor", valor_mensal, "@sinc", sincronizando, "@pix", chave_pix, "@ativa", ativa, "@acesso", ultimoacesso, "@pc", versao_pc,
                "@app", usaapp, "@fin", sinc_financeiro, "@cad", sinc_cadastros, "@ven", sinc_vendas, "@trial", trial, "@usu", usuario_pode_sinc, "@status", status, "@situacao", situacao, "@versao", versao_app_cliente, "@data", data_cadastro, "@origem", origem, "@fone", telefone, "@email", email)
        Catch ex As Exception
            RegistraErro("IncluirDadosMysql_EMPRESA_cliente_Async", ex)
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Rewrites a company's registry record. The sync flag is written only with forcaratt_sinc; the
    ''' billing fields (monthly value, active, PIX QR, message, status, overdue count) only with
    ''' cobranca; an empty oIDdaEmpresaBubble keeps the stored one. A failure is logged and thrown.
    ''' </summary>
    Public Async Function AtualizaDadosMysql_Empresa_cliente_Async(oIDdaEmpresaBubble As String, cnpj_cpf_cliente As String, nome As String, apelido As String, valor_mensal As Double, sincronizando As Boolean, chave_pix As String, ativa As Boolean, ultimoacesso As String, versao_pc As String, usaapp As Boolean, sinc_financeiro As Boolean, sinc_cadastros As Boolean, sinc_vendas As Boolean, trial As Boolean, usuario_pode_sinc As String, qrcode_pix As String, situacao As String, status As String, versao_app_cliente As String, forcaratt_sinc As Boolean, contavencidas As Integer, cobranca As Boolean) As Task
        Dim sql As String = "UPDATE empresa_cliente SET oIDdaEmpresaBubble = IF(@id = '', oIDdaEmpresaBubble, @id), nome = @nome, apelido = @apelido, chave_pix = @pix, ultimoacesso = @acesso, versao_pc = @pc, usaapp = @app, sinc_financeiro = @fin, sinc_cadastros = @cad, sinc_vendas = @ven, trial = @trial, usuario_pode_sinc = @usu, versao_app_cliente = @versao"
        If forcaratt_sinc Then sql &= ", sincronizando = @sinc"
        If cobranca Then sql &= ", valor_mensal = @valor, ativa = @ativa, qrcode_pix = @qr, situacao = @situacao, status = @status, contavencidas = @vencidas"
        Try
            Await ExecutaMysqlAsync(sql & " WHERE cnpj_cpf_cliente = @cnpj",
                "@id", oIDdaEmpresaBubble, "@cnpj", cnpj_cpf_cliente, "@nome", nome, "@apelido", apelido, "@pix", chave_pix, "@acesso", ultimoacesso, "@pc", versao_pc, "@app", usaapp, "@fin", sinc_financeiro, "@cad", sinc_cadastros,
                "@ven", sinc_vendas, "@trial", trial, "@usu", usuario_pode_sinc, "@versao", versao_app_cliente, "@sinc", sincronizando, "@valor", valor_mensal, "@ativa", ativa, "@qr", qrcode_pix, "@situacao", situacao, "@status", status, "@vencidas", contavencidas)
        Catch ex As Exception
            RegistraErro("AtualizaDadosMysql_Empresa_cliente_Async", ex)
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Applies the company's receivable settlements queued from the app: settles them locally
    ''' (Baixar_Contas_AReceber) and, when that ran to its end, clears the queue and the app's records
    ''' (Deletar_AreceberBubbleMysql). Returns the queue read. A server that can't be reached throws.
    ''' </summary>
    Public Function ObterDadosMysqlAreceber_Async(empresa As String) As Task(Of Object)
        Return AplicaFilaDeBaixasAsync("sinc_areceber_baixa", empresa, AddressOf Baixar_Contas_AReceber, AddressOf Deletar_AreceberBubbleMysql)
    End Function

    ''' <summary>The same for the payable settlements queued from the app.</summary>
    Public Function ObterDadosMysqlApagar_Async(empresa As String) As Task(Of Object)
        Return AplicaFilaDeBaixasAsync("sinc_apagar_baixa", empresa, AddressOf Baixar_Contas_Apagar, AddressOf Deletar_ApagarBubbleMysql)
    End Function

    Private Async Function AplicaFilaDeBaixasAsync(tabela As String, empresa As String, baixar As Action(Of DataTable), limpar As Func(Of Object, Task)) As Task(Of Object)
        Dim fila = Await ExecutaMysqlAsync("SELECT * FROM " & tabela & " WHERE empresa = @empresa ORDER BY id", "@empresa", empresa)
        If fila.Rows.Count > 0 Then
            chegouaoFimdoFluxo = False
            baixar(fila)
            If chegouaoFimdoFluxo Then Await limpar(fila)
        End If
        Return fila
    End Function

    ''' <summary>
    ''' Puts in _idBubble_ the app id of the company's oldest payment waiting in the payments queue,
    ''' or "" when none waits. A server that can't be reached throws.
    ''' </summary>
    Public Async Function ObterDadosMysqlLancarPagas_Async(empresa As String) As Task
        _idBubble_ = ""
        Dim fila = Await ExecutaMysqlAsync("SELECT id_bubble FROM sinc_lancar_pagas WHERE empresa = @empresa ORDER BY id LIMIT 1", "@empresa", empresa)
        If fila.Rows.Count > 0 Then _idBubble_ = fila.Rows(0)("id_bubble").ToString
    End Function

    ''' <summary>Marks the queued payment as being posted.</summary>
    Public Async Function AtualizaDadosMysqlPagasIDBubble_Async(idBubble As String) As Task
        Await ExecutaMysqlAsync("UPDATE sinc_lancar_pagas SET em_lancamento = 1 WHERE id_bubble = @id AND empresa = @empresa", "@id", idBubble, "@empresa", oIDdaEmpresaBubble)
    End Function

    ''' <summary>Takes the posted payment off the queue.</summary>
    Public Async Function DeletaDadosMysqlLancarPagas_Async(idBubble As String) As Task
        Await ExecutaMysqlAsync("DELETE FROM sinc_lancar_pagas WHERE id_bubble = @id AND empresa = @empresa", "@id", idBubble, "@empresa", oIDdaEmpresaBubble)
    End Function

    ''' <summary>
    ''' Takes off the settlement queue (sinc_apagar_baixa with apagar, else sinc_areceber_baixa) the
    ''' company's rows of a local receivable or payable that no longer exists. Errors are logged.
    ''' </summary>
    Public Async Function DeletaDadosMysqlAreceber_Async(id_areceber As String, apagar As Boolean) As Task
        Try
            Await ExecutaMysqlAsync("DELETE FROM " & If(apagar, "sinc_apagar_baixa", "sinc_areceber_baixa") & " WHERE id_areceber = @id AND empresa = @empresa", "@id", id_areceber, "@empresa", oIDdaEmpresaBubble)
        Catch ex As Exception
            RegistraErro("DeletaDadosMysqlAreceber_Async", ex)
        End Try
    End Function

#End Region

#Region "App"

    ''' <summary>GET of the app's objects of one type that meet every constraint (key, value, ... pairs, "equals").</summary>
    Private Async Function ConsultaAppAsync(tipo As String, ParamArray chaveValor() As String) As Task(Of JArray)
        Dim filtro As New JArray
        For i = 0 To chaveValor.Length - 2 Step 2
            filtro.Add(New JObject From {{"key", chaveValor(i)}, {"constraint_type", "equals"}, {"value", chaveValor(i + 1)}})
        Next
        Using cliente As New HttpClient, pedido As New HttpRequestMessage(HttpMethod.Get, My.Settings.Url_app_sincservice & If(versaoTeste, "version-test/", "") & "api/1.1/obj/" & tipo & "?constraints=" & Uri.EscapeDataString(filtro.ToString(Formatting.None)))
            pedido.Headers.Add("Authorization", "Bearer " & My.Settings.ApiToken)
            Dim resposta = Await cliente.SendAsync(pedido)
            resposta.EnsureSuccessStatusCode()
            strResponse = Await resposta.Content.ReadAsStringAsync()
            Return CType(JObject.Parse(strResponse)("response")("results"), JArray)
        End Using
    End Function

    ''' <summary>
    ''' Looks up one of the company's receivables (tipo areceber_erp) or payables (apagar_erp) in the
    ''' app: by document when one is given, else by local id, else by app id. The answer is left in
    ''' Root; retorno tells whether anything was found. With deletarmysql the record's rows also leave
    ''' the settlement queue.
    ''' </summary>
    Private Async Function ConsultaContaAppAsync(Of T)(tipo As String, ID As Integer, DOC As String, idBubble As String, deletarmysql As Boolean) As Task(Of T)
        retorno = False
        Try
            Dim chave = If(DOC.Trim <> "", "documento", If(ID > 0, "id_areceber", "_id"))
            Dim achados = Await ConsultaAppAsync(tipo, chave, If(DOC.Trim <> "", DOC, If(ID > 0, CStr(ID), idBubble)), "empresa", oIDdaEmpresaBubble)
            If achados.Count = 0 Then Return Nothing
            retorno = True
            If deletarmysql Then
                Await ExecutaMysqlAsync("DELETE FROM " & If(tipo = "apagar_erp", "sinc_apagar_baixa", "sinc_areceber_baixa") & " WHERE id_bubble = @id AND empresa = @empresa", "@id", achados(0)("_id").ToString, "@empresa", oIDdaEmpresaBubble)
            End If
            Return JsonConvert.DeserializeObject(Of T)(strResponse)
        Catch ex As Exception
            RegistraErro("Consulta " & tipo, ex)
            Return Nothing
        End Try
    End Function

    Public Async Function ConsultaAreceber_PorID_e_EMPRESA(ID As Integer, Optional DOC As String = "", Optional idBubble As String = "", Optional deletarmysql As Boolean = False) As Task(Of Boolean)
        Dim achado = Await ConsultaContaAppAsync(Of ContasAreceber.Root)("areceber_erp", ID, DOC, idBubble, deletarmysql)
        If retorno Then desSerealizaAreceber = achado
        Return retorno
    End Function

    Public Async Function ConsultaApagar_PorID_e_EMPRESA(ID As Integer, Optional DOC As String = "", Optional idBubble As String = "", Optional deletarmysql As Boolean = False) As Task(Of Boolean)
        Dim achado = Await ConsultaContaAppAsync(Of ContasApagar.Root)("apagar_erp", ID, DOC, idBubble, deletarmysql)
        If retorno Then desSerealizaApagar = achado
        Return retorno
    End Function

    ''' <summary>
    ''' Posts to the local bank ledger the company's transfers between accounts made in the app (type
    ''' movimenta_saldo: dtcpmp, valor, conta_sair, conta_entrar): the debit of the account left and the
    ''' credit of the account entered, under one document number; each transfer posted is then
    ''' deleted in the app. Errors are logged; a transfer whose movement fails stops the run and
    ''' stays in the app.
    ''' </summary>
    Public Async Function Movimenta_saldo_Entre_contas(empresa As String) As Task
        Try
            For Each mov As JObject In Await ConsultaAppAsync("movimenta_saldo", "empresa", empresa)
                Dim dt As New DataTable
                For Each campo In {"dtcpmp", "valor", "conta_sair", "conta_entrar"}
                    dt.Columns.Add(campo)
                Next
                dt.Rows.Add(mov("dtcpmp")?.ToString, mov("valor")?.ToString, mov("conta_sair")?.ToString, mov("conta_entrar")?.ToString)
                Dim documento = New Financeiro.BLL.VerificarSeoNumeroOrigemEstaUsadoBo().ObterNumeroRandonico("CX_CAIXA")
                If dt.Rows(0)("conta_sair").ToString.Trim <> "" AndAlso AddMovBanc(documento, dt, 1) Is Nothing Then Throw New Exception("Transferência " & mov("_id").ToString & " não lançada.")
                If dt.Rows(0)("conta_entrar").ToString.Trim <> "" AndAlso AddMovBanc(documento, dt, 0) Is Nothing Then Throw New Exception("Transferência " & mov("_id").ToString & " não lançada.")
                Using cliente As New HttpClient, pedido As New HttpRequestMessage(HttpMethod.Delete, My.Settings.Url_app_sincservice & If(versaoTeste, "version-test/", "") & "api/1.1/obj/movimenta_saldo/" & mov("_id").ToString)
                    pedido.Headers.Add("Authorization", "Bearer " & My.Settings.ApiToken)
                    Dim apagado = Await cliente.SendAsync(pedido)
                    apagado.EnsureSuccessStatusCode()
                End Using
            Next
        Catch ex As Exception
            RegistraErro("Movimenta_saldo_Entre_contas", ex)
        End Try
    End Function

#End Region

#Region "Cobrança"

    ''' <summary>
    ''' Builds the PIX "copy and paste" charge (EMV payload of the Brazilian central bank: key, amount,
    ''' receiver's name and city, CRC16) for the key and amount, receiver being the logged-in company,
    ''' and its QR code. The payload goes to _stringToQrCode_, the image to qrCodePixPng. False when
    ''' there is no key.
    ''' </summary>
    Public Function GerarCobrancaPIX(chave As String, valor As Double) As Boolean
        Sinc._stringToQrCode_ = ""
        qrCodePixPng = Nothing
        If chave Is Nothing OrElse chave.Trim = "" Then Return False
        Dim campo = Function(id As String, v As String) id & v.Length.ToString("00") & v
        Dim payload = campo("00", "01") & campo("26", campo("00", "br.gov.bcb.pix") & campo("01", chave.Trim)) & campo("52", "0000") & campo("53", "986") &
            If(valor > 0, campo("54", valor.ToString("0.00", Globalization.CultureInfo.InvariantCulture)), "") & campo("58", "BR") &
            campo("59", TextoPix(DadosEmpresaLogada?.NEmpr, 25)) & campo("60", TextoPix(DadosEmpresaLogada?.Cid, 15)) & campo("62", campo("05", "***")) & "6304"
        Dim crc As Integer = &HFFFF
        For Each b In Encoding.UTF8.GetBytes(payload)
            crc = crc Xor (CInt(b) << 8)
            For i = 1 To 8
                crc = If((crc And &H8000) <> 0, ((crc << 1) Xor &H1021) And &HFFFF, (crc << 1) And &HFFFF)
            Next
        Next
        Sinc._stringToQrCode_ = payload & crc.ToString("X4")
        Using gerador As New QRCodeGenerator, dados = gerador.CreateQrCode(Sinc._stringToQrCode_, QRCodeGenerator.ECCLevel.M)
            qrCodePixPng = New PngByteQRCode(dados).GetGraphic(10)
        End Using
        Return True
    End Function

    ''' <summary>Upper case without accents, cut to the size a PIX field allows.</summary>
    Private Shared Function TextoPix(texto As String, tamanho As Integer) As String
        Dim semAcento = String.Concat(If(texto, "").Trim.ToUpperInvariant.Normalize(NormalizationForm.FormD).Where(Function(c) Globalization.CharUnicodeInfo.GetUnicodeCategory(c) <> Globalization.UnicodeCategory.NonSpacingMark))
        Return If(semAcento = "", "NAO INFORMADO", Extencoes_Solar.Solar.Extencao.ExtencaoSolar.Left(semAcento, tamanho))
    End Function

    ''' <summary>
    ''' E-mails the client whose registry record is loaded (or the address given) about its
    ''' instalments with the vendor: kind 7 one overdue, 3 several overdue, 4 system blocked, 0 none
    ''' open. Overdue mails list _textParcelas_ and carry the PIX charge of GerarCobrancaPIX.
    ''' </summary>
    Public Async Function EnviarEmailParcelasJoin(tipo As Integer, email As String, enviar As Boolean) As Task
        If Not enviar Then Return
        If email.Trim = "" AndAlso Sinc.dtDadosClienteMysql IsNot Nothing AndAlso Sinc.dtDadosClienteMysql.Rows.Count > 0 Then
            email = Sinc.dtDadosClienteMysql.Rows(0)("email").ToString.Trim
        End If
        If email.Trim = "" Then Return
        Dim assunto, texto As String
        Select Case tipo
            Case 7
                assunto = "Parcela vencida com a NORTEVALE"
                texto = "Sua empresa possui uma parcela vencida:"
            Case 3
                assunto = "Parcelas vencidas com a NORTEVALE"
                texto = "Sua empresa possui parcelas vencidas:"
            Case 4
                assunto = "Sistema bloqueado por parcelas vencidas"
                texto = "O sistema foi bloqueado pelas parcelas vencidas abaixo. Regularize-as para voltar a usá-lo:"
            Case Else
                assunto = "Sua situação com a NORTEVALE"
                texto = "Sua empresa não possui parcelas em aberto com NORTEVALE."
        End Select
        If tipo <> 0 Then
            texto &= vbCrLf & Sinc._textParcelas_ & vbCrLf & "Valor: R$ " & FormatNumber(Sinc._somarCampoPIX_, 2)
            If Sinc._stringToQrCode_ <> "" Then texto &= vbCrLf & "PIX copia e cola: " & Sinc._stringToQrCode_
            texto &= vbCrLf & "Caso já tenha pago a parcela, favor desconsiderar."
        End If
        Await EnviarAsync(email, assunto, texto)
    End Function

#End Region

End Class
