' Records receipts against receivables during sync. It builds a CX_RECEBIDAS receipt from a
' receivable row plus optional app data and saves it through the business layer. The receivable is
' then either deleted (full settlement) or has its balance rewritten (partial settlement). Each
' public method raises tonomeiodeumaconversacombubble on entry and lowers it before a normal
' return. Most failures are written to KeyLog and swallowed, so callers learn the outcome from the
' Boolean or the returned object. Baixar_Contas_Apagar walks the app rows, drawing one origin
' number for the batch before passing each row to BaixarContasAP.
Imports GENERIC.BLL
Imports Key.Entidades
Imports Key.LOG
Imports Loguin.Entidades
Imports Financeiro.BLL
Imports Extencoes_Solar.Solar


Partial Public Class Sinc



    ''' <summary>
    ''' Holds the receipt only while AdicionoCX_RECEIDAS runs; its Finally block sets it back to
    ''' Nothing.
    ''' </summary>
    Private _CX_RECEBIDAS As CX_RECEBIDAS
    ''' <summary>
    ''' The business objects in these three fields are created fresh on each call and released in
    ''' the matching Finally block.
    ''' </summary>
    Private _AdicionarCX_RECEBIDAS As AdicionarCX_RECEBIDASBo
    Private _ExcluirAReceberBo As ExcluirAReceberBo
    Private _AlterarAReceberBo As AlterarAReceberBo

    ''' <summary>
    ''' Carries the receivable ID, and for a partial settlement the new Saldo, to the delete or
    ''' update business object.
    ''' </summary>
    Private _Areceber As AReceber

    ''' <summary>
    ''' Saves an already built receipt and returns the business object's result; doc appears only in
    ''' the success log text. Only AdicionarCX_RECEBIDASExceptions is caught here, so any other
    ''' exception reaches the caller after Finally runs.
    ''' </summary>
    Public Function AdicionoCX_RECEIDAS(_oCX_RECEBIDAS As CX_RECEBIDAS, doc As String) As Boolean
        tonomeiodeumaconversacombubble = True
        Try
            _AdicionarCX_RECEBIDAS = New AdicionarCX_RECEBIDASBo
            _CX_RECEBIDAS = _oCX_RECEBIDAS
            _AdicionarCX_RECEBIDAS._CX_RECEBIDAS = _CX_RECEBIDAS
            ' retorno is the shared field rather than a local, and the Finally block reads it to
            ' decide whether to write the success entry.
            retorno = _AdicionarCX_RECEBIDAS.AdicionarCX_RECEBIDAS()

            If retorno Then
                ' deu certo mas não terei mensagem positiva aqui
            End If

        Catch ex As AdicionarCX_RECEBIDASExceptions
            _log = New KeyLog
            Wait.BLL.Wait.Close()
            Dim acao As String = "Erros AdicionoCX_RECEIDAS SINC"
            msgLog = "Erro no processo " & vbCrLf & ex.Message & vbCrLf & ex.StackTrace & "|" & Environment.UserName & "|" & FormatDateTime(Date.Now, DateFormat.GeneralDate)
            _log.Log("C:\JOIN\LOG\", msgLog, acao)
            _log = Nothing

        Finally
            ' The success entry is keyed by user code, user name and the short date passed through
            ' PreparaStringNFe.
            If retorno Then
                _log = New KeyLog
                Wait.BLL.Wait.Close()
                Dim acao As String = CStr(usuario.CUsuario) & "-" & usuario.NUsuario & "-" & Extencao.ExtencaoSolar.PreparaStringNFe(FormatDateTime(Date.Now, DateFormat.ShortDate).ToString, True, True)
                msgLog = "Incluiu Contas Recebidas pela Operação Documento : " & doc & "|" & Environment.UserName & "|" & FormatDateTime(Date.Now, DateFormat.GeneralDate)
                _log.Log("C:\JOIN\LOG\", msgLog, acao)
                _log = Nothing
            End If
            _AdicionarCX_RECEBIDAS = Nothing
            _CX_RECEBIDAS = Nothing
        End Try
        tonomeiodeumaconversacombubble = False
        Return retorno


    End Function

    ''' <summary>
    ''' Builds the receipt without saving it, using the first row of dtResultado (the receivable
    ''' being settled) and, when present, the first row of datos_app. It returns an empty object
    ''' when dtResultado is Nothing or has no rows. If an exception is logged partway, it returns
    ''' whatever was filled in so far.
    ''' </summary>
    Public Function addCX_Recebidas(id As Integer, Doc As String,
                                    CClifor As Integer,
                                    Emissao As Date,
                                    Receber As Double,
                                    TDoc As String,
                                    juro As Double,
                                    desconto As Double,
                                    Optional formaBaixa As String = "Integral",
                                    Optional qLinha As Integer = 0,
                                    Optional dtResultado As DataTable = Nothing,
                                    Optional agrup As String = "",
                                    Optional datos_app As DataTable = Nothing) As CX_RECEBIDAS

        Dim oCX_Rec As New CX_RECEBIDAS
        tonomeiodeumaconversacombubble = True
        Try
            If dtResultado Is Nothing OrElse dtResultado.Rows.Count = 0 Then
                tonomeiodeumaconversacombubble = False
                Return oCX_Rec
            End If
            With oCX_Rec
                .Origem2 = agrup
                ' Origem1 comes from the receivable's Doc, passed to Left with a length of 9.
                .Origem1 = Extencao.ExtencaoSolar.Left(dtResultado.Rows(0)("Doc").ToString, 9)
                .CCliFor = CClifor
                .NCliFor = dtResultado.Rows(0)("NClifor").ToString
                ' CLocal is copied only when positive; Val of a blank string is 0, so an empty
                ' column leaves the property at its default.
                If Val(dtResultado.Rows(0)("CLocal").ToString) > 0 Then
                    .CLocal = Val(dtResultado.Rows(0)("CLocal").ToString)

                End If
                .CConta = Val(dtResultado.Rows(0)("CConta").ToString)
                .TDoc = TDoc
                .Bco = dtResultado.Rows(0)("Coutro").ToString
                ' Dates are stored as short-date strings: DMov is the settlement date passed in,
                ' while DEmis and DVenc come from the receivable.
                .DMov = FormatDateTime(Emissao, DateFormat.ShortDate)
                .DEmis = FormatDateTime(dtResultado.Rows(0)("DEmis").ToString, DateFormat.ShortDate)
                .DVenc = FormatDateTime(dtResultado.Rows(0)("DVenc").ToString, DateFormat.ShortDate)
                .Doc = dtResultado.Rows(0)("Doc").ToString
                ' Valor and Recebido both hold the received amount at two decimals; for example,
                ' 1234.5 becomes "1,234.50" under an en-US culture.
                .Valor = FormatNumber(Receber, 2)
                .Recebido = FormatNumber(Receber, 2)
                Dim obs As String = ""
                ' The note cites the settling document and the receivable ID. It adds the
                ' upper-cased Nosso número when Origem2 is not blank, then appends the
                ' receivable's Obs1 on a new line.
                obs = "Recebimento por meio de Baixa do Documento : " & Doc.Trim & ", relacionados aos dados do Contas a Receber ID : " & dtResultado.Rows(0)("ID").ToString
                If dtResultado.Rows(0)("Origem2").ToString.Trim <> "" Then
                    obs = obs & " , Nosso número : " & dtResultado.Rows(0)("Origem2").ToString.ToUpper
                End If
                obs = obs & vbCrLf & dtResultado.Rows(0)("Obs1").ToString

                ' These parameter values stand unless datos_app supplies juros and desc below.
                .Juro = FormatNumber(juro, 2)
                .Desc = FormatNumber(desconto, 2)
                .iDesc = FormatNumber(desconto, 2)
                .Obs1 = obs
                .CVend = Val(dtResultado.Rows(0)("CVend").ToString)
                .CCusto = Val(dtResultado.Rows(0)("CCusto").ToString)
                ' This Try makes datos_app optional. If it is Nothing, empty or lacks a column,
                ' the exception is swallowed and the values set above remain. A failure at the
                ' ccusto read also skips the juros and desc overrides.
                Try
                    ' A positive cost center from the app replaces the one taken from the
                    ' receivable.
                    If Val(datos_app.Rows(0)("ccusto").ToString) > 0 Then
                        'esta preenchido
                        .CCusto = Val(datos_app.Rows(0)("ccusto").ToString) '/// coloco o centro de custo vindo do aplicativo

                        Dim CentroDeCusto As Integer = 0
                        Dim NCentroDeCusto As String = ""
                        ' If reading ccusto fails here, CentroDeCusto stays 0 and the lookup below
                        ' is skipped.
                        Try
                            CentroDeCusto = Val(datos_app.Rows(0)("ccusto").ToString)
                            NCentroDeCusto = datos_app.Rows(0)("ncusto").ToString

                        Catch ex As Exception
                            'não deu, Centro de Custo não existe mais coloco o que esta no banco
                        End Try

                        If CentroDeCusto > 0 Then
                            _ConsultaGenericaBo = New ConsultaGenericaBo()

                            ' Checks whether this cost center already exists in CX_CCusto.
                            Dim dthes As DataTable = _ConsultaGenericaBo.ConsultaGenerica("Select * from CX_CCusto where CCUSTO =" & CentroDeCusto)

                            ' A missing cost center is inserted through Adiciona_CX_CustoSinc. Its
                            ' name is escaped by doubling backslashes and single quotes.
                            If dthes.Rows.Count = 0 Then
                                'adiciono 
                                Dim retobase As Task(Of Boolean) = Adiciona_CX_CustoSinc("insert into  CX_CCusto (CCusto,NCUsto,Desab)  values (" & CentroDeCusto & ",'" & NCentroDeCusto.Replace("\", "\\").Replace("'", "''") & "'," & False & ")")
                            End If
                        End If
                    End If

                    ' App values are parsed with isNumero and rounded to two decimals, replacing
                    ' the parameter juro and desconto.
                    .Juro = FormatNumber(Extencao.ExtencaoSolar.isNumero(datos_app.Rows(0)("juros").ToString), 2)
                    .Desc = FormatNumber(Extencao.ExtencaoSolar.isNumero(datos_app.Rows(0)("desc").ToString), 2)
                    .iDesc = FormatNumber(Extencao.ExtencaoSolar.isNumero(datos_app.Rows(0)("desc").ToString), 2)
                Catch ex As Exception

                End Try

                ' TRcbto is fixed to "AP", and Forma is copied from the receivable.
                .TRcbto = "AP"
                .Forma = dtResultado.Rows(0)("Forma").ToString


            End With

        Catch ex As Exception
            ' Closes the wait screen before logging so the error does not leave it open.
            _log = New KeyLog
            Wait.BLL.Wait.Close()
            Dim acao As String = "Erros addCX_Recebidas SINC"
            msgLog = "Erro no processo " & vbCrLf & ex.Message & vbCrLf & ex.StackTrace & "|" & Environment.UserName & "|" & FormatDateTime(Date.Now, DateFormat.GeneralDate)
            _log.Log("C:\JOIN\LOG\", msgLog, acao)
            _log = Nothing
        End Try
        tonomeiodeumaconversacombubble = False
        Return oCX_Rec
    End Function

    ''' <summary>
    ''' Full settlement deletes the receivable row by ID. A False result from ExcluirAReceber is
    ''' turned into an exception that the Catch below logs, so the caller sees False.
    ''' </summary>
    Public Function BaixaIntegral(id As Integer, doc As String, cclifor As Integer, ocom As String, id_Bubble As String, datos_app As DataTable) As Boolean
        Dim retorno As Boolean = False
        tonomeiodeumaconversacombubble = True
        Try

            _ExcluirAReceberBo = New ExcluirAReceberBo

            _Areceber = New AReceber
            _Areceber.ID = id
            _ExcluirAReceberBo._Areceber = _Areceber
            retorno = _ExcluirAReceberBo.ExcluirAReceber()

            If retorno = False Then
                Throw New ExcluirAreceberExceptions("Não conseguimos concluir com êxito esta operação." & vbCrLf & "Excluir movimento de CONTAS À RECEBER do documento  : " & doc.Trim)
            End If

            ' The success entry records doc and the source named in ocom.
            _log = New KeyLog
            Wait.BLL.Wait.Close()
            Dim acao As String = CStr(usuario.CUsuario) & "-" & usuario.NUsuario & "-" & Extencao.ExtencaoSolar.PreparaStringNFe(FormatDateTime(Date.Now, DateFormat.ShortDate).ToString, True, True)
            msgLog = "Excluiu Contas à Receber da Operação Documento : " & doc & "|" & ", porque a mesma foi alvo de Recebimento por meio de : " & ocom & ". " & Environment.UserName & "|" & FormatDateTime(Date.Now, DateFormat.GeneralDate)
            _log.Log("C:\JOIN\\LOG\", msgLog, acao)
            _log = Nothing

        Catch ex As Exception
            _log = New KeyLog
            Wait.BLL.Wait.Close()
            Dim acao As String = "Erros BaixaIntegral SINC"
            msgLog = "Erro no processo " & vbCrLf & ex.Message & vbCrLf & ex.StackTrace & "|" & Environment.UserName & "|" & FormatDateTime(Date.Now, DateFormat.GeneralDate)
            _log.Log("C:\JOIN\LOG\", msgLog, acao)
            _log = Nothing

        Finally
            _ExcluirAReceberBo = Nothing

        End Try
        tonomeiodeumaconversacombubble = False
        Return retorno
    End Function

    ''' <summary>
    ''' Partial settlement keeps the receivable and writes nSaldo as its new balance exactly as
    ''' given; no subtraction happens here.
    ''' </summary>
    Public Function BaixaParcial(id As Integer, doc As String, cclifor As Integer, ocom As String, id_Bubble As String, datos_app As DataTable, nSaldo As Double) As Boolean
        tonomeiodeumaconversacombubble = True
        Dim retorno As Boolean = False
        Try

            _AlterarAReceberBo = New AlterarAReceberBo
            _Areceber = New AReceber
            _Areceber.ID = id
            Dim crec As Double = nSaldo
            _Areceber.Saldo = crec
            _AlterarAReceberBo._AReceber = _Areceber
            retorno = _AlterarAReceberBo.AlterarAReceber()

            If Not retorno Then
                ' A failed update raises ExcluirAreceberExceptions, which the Catch below logs,
                ' and the method returns False.
                Throw New ExcluirAreceberExceptions("Não conseguimos concluir com êxito esta operação." & vbCrLf & "Alterar movimento de CONTAS À RECEBER do documento  : " & doc.Trim)
            End If

            _log = New KeyLog
            Wait.BLL.Wait.Close()
            Dim acao As String = CStr(usuario.CUsuario) & "-" & usuario.NUsuario & "-" & Extencao.ExtencaoSolar.PreparaStringNFe(FormatDateTime(Date.Now, DateFormat.ShortDate).ToString, True, True)
            msgLog = "Alrerou Contas à Receber da Operação Documento : " & doc & "|" & ", porque a mesma foi alvo de RECEBIMENTO PARCIAL por meio de : " & ocom & ". " & Environment.UserName & "|" & FormatDateTime(Date.Now, DateFormat.GeneralDate)
            _log.Log("C:\JOIN\LOG\", msgLog, acao)
            _log = Nothing

        Catch ex As Exception
            _log = New KeyLog
            Wait.BLL.Wait.Close()
            Dim acao As String = "Erros BaixaParcial SINC"
            msgLog = "Erro no processo " & vbCrLf & ex.Message & vbCrLf & ex.StackTrace & "|" & Environment.UserName & "|" & FormatDateTime(Date.Now, DateFormat.GeneralDate)
            _log.Log("C:\JOIN\LOG\", msgLog, acao)
            _log = Nothing

        Finally
            _AlterarAReceberBo = Nothing

        End Try
        tonomeiodeumaconversacombubble = False
        Return retorno
    End Function

    ''' <summary>
    ''' Processes the app rows in order. Only rows whose id_areceber is above 0 are settled; all of
    ''' them share one origin number drawn from CX_PAGAS. chegouaoFimdoFluxo is set only when the
    ''' loop finishes without an exception.
    ''' </summary>
    Public Sub Baixar_Contas_Apagar(datos_app As DataTable)
        Try
            tonomeiodeumaconversacombubble = True
            Dim verificarSeONumeroDeOrigemEstaUsadoBo As New VerificarSeoNumeroOrigemEstaUsadoBo()
            Dim inicio As String = ""
            Dim formar As String = ""
            Dim orig As String = ""
            Dim x As Boolean = False
            ' formar and orig are reassigned for every qualifying row, so BaixarContasAP receives
            ' the current row's values.
            For Each linha As DataRow In datos_app.Rows
                If linha.Item("id_areceber") > 0 Then
                    formar = linha.Item("forma_rec").ToString
                    orig = CStr(linha.Item("id_areceber"))

                    ' x limits the draw to the first qualifying row. The verifier is set to
                    ' Nothing after that draw, so it must not be reached again.
                    If x = False Then
                        x = True
                        formar = linha.Item("forma_rec").ToString
                        orig = CStr(linha.Item("id_areceber"))

                        Dim ptcom2pontos As Boolean = False


                        ' Contains is case-sensitive, so this matches only when forma_rec holds
                        ' the upper-case text PERMUTA. In that case "PT" is passed as the second
                        ' argument of ObterNumeroRandonico.
                        If formar.Trim.Contains("Permuta".ToUpper) Then ptcom2pontos = True


                        inicio = verificarSeONumeroDeOrigemEstaUsadoBo.ObterNumeroRandonico("CX_PAGAS", If(ptcom2pontos, "PT", ""))
                        verificarSeONumeroDeOrigemEstaUsadoBo = Nothing

                    End If

                    ' Each row's valor, desc and juros are parsed with isNumero and formatted to
                    ' two decimals before the call.
                    BaixarContasAP(linha.Item("id_areceber"), linha.Item("forma_rec").ToString.Trim, linha.Item("data").ToString, inicio, formar, orig, datos_app, FormatNumber(Extencao.ExtencaoSolar.isNumero(linha.Item("valor").ToString), 2), FormatNumber(Extencao.ExtencaoSolar.isNumero(linha.Item("desc").ToString), 2), FormatNumber(Extencao.ExtencaoSolar.isNumero(linha.Item("juros").ToString), 2))
                    ' Raises the flag again after each row so it stays set until the loop ends.
                    tonomeiodeumaconversacombubble = True

                End If

            Next
            ' Reached only when every row was handled without an exception.
            chegouaoFimdoFluxo = True

        Catch ex As Exception
            _log = New KeyLog
            Wait.BLL.Wait.Close()
            Dim acao As String = "Erros Baixar_Contas_Apagar SINC"
            msgLog = "Erro no processo " & vbCrLf & ex.Message & vbCrLf & ex.StackTrace & "|" & Environment.UserName & "|" & FormatDateTime(Date.Now, DateFormat.GeneralDate)
            _log.Log("C:\JOIN\LOG\", msgLog, acao)
            _log = Nothing

        End Try
        ' Cleared on both the normal and the logged-error path.
        tonomeiodeumaconversacombubble = False
    End Sub


End Class
