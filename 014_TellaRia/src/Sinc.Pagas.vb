' Builds paid cash-movement records, settles payable entries and uploads product data in bulk. A
' paid record is filled either from the first row of a query result or from the first result of a
' deserialized app response. A payable is settled by deleting it on full payment or rewriting its
' balance on partial payment. Each operation sets tonomeiodeumaconversacombubble to True on entry
' and back to False before returning. Errors are written to a KeyLog entry after closing the wait
' screen and become a default return value instead of propagating.
Imports Extencoes_Solar.Solar.Extencao
Imports Key.LOG
Imports System.Data.OleDb
Imports System.Threading
Imports Unimake
Imports System.Net
Imports Newtonsoft.Json
Imports RestSharp
Imports System.Linq

Partial Public Class Sinc


    ''' <summary>
    ''' Outcome of the last Adiciona_Produtos_BULK_SIC call; reset to False on entry and set True
    ''' only when the HTTP call succeeds and its body has no "error" text.
    ''' </summary>
    Public retornoBulk As Boolean
    ''' <summary>
    ''' Last RestResponse from the bulk upload, left public so callers can inspect status and
    ''' content after the call.
    ''' </summary>
    Public sreponsea As RestResponse

    ''' <summary>
    ''' Created fresh inside BaixaIntegralAP and set to Nothing in its Finally, so it only holds a
    ''' value during that call.
    ''' </summary>
    Dim _ExcluirAPagar As Financeiro.BLL.ExcluirAPagarBo
    ''' <summary>
    ''' Same lifetime as _ExcluirAPagar, but owned by BaixaParcialAP.
    ''' </summary>
    Dim _AlterarAPagarBo As Financeiro.BLL.AlterarAPagarBo

    ''' <summary>
    ''' Entity handed to the payable business objects; it carries only the ID, plus Saldo for a
    ''' partial payment, and is replaced on every call.
    ''' </summary>
    Dim _Apagar As Key.Entidades.Apagar

    ''' <summary>
    ''' Body of the last bulk response. It is kept between calls and included in the bulk error log.
    ''' </summary>
    Dim strResponse As String
    ''' <summary>
    ''' When True, Adiciona_Produtos_BULK_SIC skips its own connectivity probe.
    ''' </summary>
    Public temInternet As Boolean


    ''' <summary>
    ''' Shared switch: when True, the bulk URL gets "version-test/" inserted between the base
    ''' address and "api/1.1".
    ''' </summary>
    Public Shared versaoTeste As Boolean

    ''' <summary>
    ''' Chooses its source by deseriolizado: Nothing means the query rows in dtResultado are used,
    ''' otherwise the first app result is used. With no usable source it returns an empty entity.
    ''' After an exception it returns whatever fields were filled before the failure.
    ''' </summary>
    Function addCX_Pagas(id As Integer, Doc As String, CClifor As Integer, Emissao As Date, Receber As Double, TDoc As String, juro As Double, desconto As Double, Optional formaBaixa As String = "Integral", Optional qLinha As Integer = 0, Optional dtResultado As DataTable = Nothing, Optional agrup As String = "", Optional datos_app As DataTable = Nothing, Optional deseriolizado As ContasPagas.Root = Nothing) As Key.Entidades.CX_PAGAS

        tonomeiodeumaconversacombubble = True
        Dim _cx_Pagas As Key.Entidades.CX_PAGAS = New Key.Entidades.CX_PAGAS
        Try



            ' An empty or missing dtResultado ends the call here with a blank entity, so callers
            ' must check the returned fields.
            If (deseriolizado Is Nothing) Then
                If dtResultado Is Nothing Then
                    tonomeiodeumaconversacombubble = False
                    Return _cx_Pagas
                End If
                If dtResultado.Rows.Count = 0 Then
                    tonomeiodeumaconversacombubble = False
                    Return _cx_Pagas
                End If
                _cx_Pagas.Origem2 = agrup
                ' Left keeps at most the first 9 characters, e.g. "1234567890AB" gives
                ' "123456789", while a shorter Doc is kept whole.
                _cx_Pagas.Origem1 = Left(dtResultado.Rows(0)("Doc").ToString(), 9)

                _cx_Pagas.CCliFor = CClifor
                _cx_Pagas.NCliFor = dtResultado.Rows(0)("NClifor").ToString()
                _cx_Pagas.CConta = Val(dtResultado.Rows(0)("CConta").ToString())
                _cx_Pagas.TDoc = TDoc

                _cx_Pagas.Bco = dtResultado.Rows(0)("Coutro").ToString()
                ' DMov comes from the Emissao argument. DEmis and DVenc come from the row,
                ' formatted to a short date and parsed back, which drops any time of day.
                _cx_Pagas.DMov = FormatDateTime(Emissao, Microsoft.VisualBasic.DateFormat.ShortDate)
                _cx_Pagas.DEmis = CDate(FormatDateTime(CDate(dtResultado.Rows(0)("DEmis").ToString()), Microsoft.VisualBasic.DateFormat.ShortDate))
                _cx_Pagas.DVenc = CDate(FormatDateTime(CDate(dtResultado.Rows(0)("DVenc").ToString()), Microsoft.VisualBasic.DateFormat.ShortDate))
                _cx_Pagas.Doc = dtResultado.Rows(0)("Doc").ToString()


                ' Valor and Pago both get the Receber amount formatted to two decimals, e.g. 12.3
                ' becomes 12.30, so the full amount is recorded as paid.
                _cx_Pagas.Valor = FormatNumber((Receber), 2)
                _cx_Pagas.Pago = FormatNumber((Receber), 2)

                Dim Obs1 As String = ""
                ' dtResultado is already known to be non-null here, so the payable ID clause is
                ' always appended to the note.
                Obs1 = "Pagamento por meio de Baixa do Documento : " + Doc.Trim & IIf((dtResultado IsNot Nothing), ", relacionados aos dados do Contas a Pagar ID : " + dtResultado.Rows(0)("ID").ToString(), "")
                ' The origin is added in upper case only when the row's Origem2 is not blank.
                If (dtResultado.Rows(0)("Origem2").ToString.Trim <> "") Then
                    Obs1 += " , Origem : " + dtResultado.Rows(0)("Origem2").ToString.ToUpper
                End If
                ' The row's existing note is kept on a new line below the generated text.
                Obs1 += vbNewLine + dtResultado.Rows(0)("Obs1").ToString()


                ' These argument values stand unless the datos_app block below overrides them.
                _cx_Pagas.Juro = FormatNumber((juro), 2)
                _cx_Pagas.Desc = FormatNumber((desconto), 2)
                _cx_Pagas.iDesc = FormatNumber((desconto), 2)

                _cx_Pagas.Obs1 = Obs1

                _cx_Pagas.CVend = Val(dtResultado.Rows(0)("CVend").ToString())
                _cx_Pagas.CCusto = Val(dtResultado.Rows(0)("CCusto").ToString())
                ' datos_app is optional. If it is Nothing or lacks a column, the exception is
                ' swallowed and the argument values for Juro and Desc remain. A failure after the
                ' cost-centre override also skips the Juro and Desc overrides.
                Try
                    ' A positive app cost centre replaces the one read from the row. Zero or blank
                    ' keeps the row value but still reaches the Juro and Desc overrides.
                    If Val(datos_app.Rows(0)("ccusto").ToString) > 0 Then
                        _cx_Pagas.CCusto = Val(datos_app.Rows(0)("ccusto").ToString)
                        Dim CCustoI = 0
                        Dim CCustoS = ""
                        Try

                            CCustoI = Val(datos_app.Rows(0)("ccusto").ToString)
                            CCustoS = datos_app.Rows(0)("ncusto").ToString
                        Catch ex As Exception

                        End Try
                        ' The code is looked up in CX_CCusto and inserted only when absent, so a
                        ' repeat sync does not duplicate it. Single quotes in the name are doubled
                        ' for the SQL literal, e.g. A'B becomes A''B.
                        If CCustoI > 0 Then
                            _ConsultaGenericaBo = New GENERIC.BLL.ConsultaGenericaBo
                            Dim dt As DataTable = _ConsultaGenericaBo.ConsultaGenerica("Select * from CX_CCusto where CCUSTO =" & CCustoI)

                            If dt.Rows.Count = 0 Then
                                ' False is concatenated into the SQL as its text form for the
                                ' Desab column.
                                Adiciona_CX_CustoSinc("insert into  CX_CCusto (CCusto,NCUsto,Desab)  values (" & CCustoI & ",'" & CCustoS.Replace("'", "''") & "'," & False & ")")
                            End If
                        End If

                    End If
                    ' When present, the app row's juros and desc columns win over the juro and
                    ' desconto arguments.
                    _cx_Pagas.Juro = FormatNumber(datos_app.Rows(0)("juros").ToString.isNumero, 2)
                    _cx_Pagas.Desc = FormatNumber(datos_app.Rows(0)("desc").ToString.isNumero, 2)
                    _cx_Pagas.iDesc = FormatNumber(datos_app.Rows(0)("desc").ToString.isNumero, 2)

                Catch ex As Exception
                End Try
                ' "AP" tags records built from payable rows; the app path uses "AV".
                _cx_Pagas.TPgto = "AP"

                _cx_Pagas.Forma = dtResultado.Rows(0)("Forma").ToString()
            Else
                _cx_Pagas.Origem2 = agrup
                ' Only the first entry of response.results is read; any further entries are
                ' ignored here.
                _cx_Pagas.Origem1 = Left(deseriolizado.response.results(0).documento.ToString(), 9)

                _cx_Pagas.CCliFor = CClifor
                _cx_Pagas.NCliFor = deseriolizado.response.results(0).nome_cliente.ToString()
                _cx_Pagas.CConta = Val(deseriolizado.response.results(0).codigo_contagerencial.ToString())
                _cx_Pagas.TDoc = TDoc

                ' Bco is assigned only when the response carries a bank, otherwise the entity
                ' default stays.
                If (deseriolizado.response.results(0).banco IsNot Nothing) Then
                    _cx_Pagas.Bco = deseriolizado.response.results(0).banco.ToString()
                End If

                _cx_Pagas.DMov = FormatDateTime(Emissao, Microsoft.VisualBasic.DateFormat.ShortDate)
                ' On this path all three dates take the Emissao argument.
                _cx_Pagas.DEmis = _cx_Pagas.DMov
                _cx_Pagas.DVenc = _cx_Pagas.DMov
                _cx_Pagas.Doc = deseriolizado.response.results(0).documento.ToString()


                _cx_Pagas.Valor = FormatNumber((Receber), 2)
                _cx_Pagas.Pago = FormatNumber((Receber), 2)

                Dim Obs1 As String = ""
                Obs1 = "Pagamento AVULSO pelo APP do Documento : " + Doc.Trim


                _cx_Pagas.Juro = FormatNumber((juro), 2)
                _cx_Pagas.Desc = FormatNumber((desconto), 2)
                _cx_Pagas.iDesc = FormatNumber((desconto), 2)

                _cx_Pagas.Obs1 = Obs1

                _cx_Pagas.CVend = 0
                _cx_Pagas.CCusto = Val(deseriolizado.response.results(0).ccusto.ToString())

                ' The record is flagged as synced only when _idBubble_ holds a non-blank value.
                If (_idBubble_.Trim() <> "") Then
                    _cx_Pagas.Sinc = True
                End If
                Try
                    ' Same ensure-exists step as the query path, with the name taken from
                    ' descricao_centrodecustos. Failures are swallowed, so the record is still
                    ' returned.
                    If Val(_cx_Pagas.CCusto) > 0 Then
                        Dim CCustoI = 0
                        Dim CCustoS = ""
                        Try
                            CCustoI = Val(_cx_Pagas.CCusto)
                            CCustoS = deseriolizado.response.results(0).descricao_centrodecustos.ToString()
                        Catch ex As Exception

                        End Try
                        If CCustoI > 0 Then
                            _ConsultaGenericaBo = New GENERIC.BLL.ConsultaGenericaBo
                            Dim dt As DataTable = _ConsultaGenericaBo.ConsultaGenerica("Select * from CX_CCusto where CCUSTO =" & CCustoI)

                            If dt.Rows.Count = 0 Then
                                Adiciona_CX_CustoSinc("insert into  CX_CCusto (CCusto,NCUsto,Desab)  values (" & CCustoI & ",'" & CCustoS.Replace("'", "''") & "'," & False & ")")
                            End If
                        End If

                    End If

                Catch ex As Exception
                End Try
                _cx_Pagas.TPgto = "AV"

                _cx_Pagas.Forma = deseriolizado.response.results(0).tipo_doc.ToString()
            End If


        Catch ex As Exception
            ' On failure the wait screen is closed and the error logged; the partly built entity
            ' is still returned below.
            _log = New KeyLog
            Wait.BLL.Wait.Close()
            Dim titulo As String = "Erros addCX_Pagas SINC"
            msgLog = "Erro no processo " & vbNewLine + ex.Message + vbNewLine + ex.StackTrace + "|" & System.Environment.UserName & "|" & FormatDateTime(Date.Now, Microsoft.VisualBasic.DateFormat.GeneralDate)
            _log.Log("C:\JOIN\LOG\", msgLog, titulo)
            _log = Nothing

        End Try
        tonomeiodeumaconversacombubble = False
        Return _cx_Pagas
    End Function

    ''' <summary>
    ''' Handles a full payment by deleting the payable with the given id. Of the arguments, only id,
    ''' doc and ocom are used. It returns the business object's result, and False after any failure.
    ''' </summary>
    Function BaixaIntegralAP(id As Integer, doc As String, cclifor As Integer, ocom As String, id_Bubble As String, datos_app As DataTable) As Boolean
        Dim retorno As Boolean = False
        tonomeiodeumaconversacombubble = True
        Try

            _ExcluirAPagar = New Financeiro.BLL.ExcluirAPagarBo
            _Apagar = New Key.Entidades.Apagar
            _Apagar.ID = id
            _ExcluirAPagar._APagar = _Apagar
            retorno = _ExcluirAPagar.ExcluirAPagar()
            If retorno = False Then
                ' A False result is turned into an exception so it goes through the same logging
                ' path as other errors; retorno stays False.
                Throw New Financeiro.BLL.ExcluirAreceberExceptions("Não conseguimos concluir com êxito esta operação." & vbNewLine & "Excluir movimento de CONTAS À PAGAR do documento  : " + doc.Trim())
            Else
                'deve adicionar L O G 
                _log = New KeyLog
                Wait.BLL.Wait.Close()
                Dim CabLog As String
                ' The log header combines user code, user name and the current short date passed
                ' through PreparaStringNFe.
                CabLog = usuario.CUsuario & "-" & usuario.NUsuario & "-" + PreparaStringNFe(FormatDateTime(DateTime.Now, Microsoft.VisualBasic.DateFormat.ShortDate).ToString, True, True)
                msgLog = "Excluiu Contas à Pagar da Operação Documento : " & doc + "|, porque a mesma foi alvo de Pagamento por meio de : " & ocom & ". " & System.Environment.UserName & "|" & FormatDateTime(Date.Now, Microsoft.VisualBasic.DateFormat.GeneralDate)
                _log.Log("C:\JOIN\\LOG\", msgLog, CabLog)
                _log = Nothing
            End If

        Catch ex As Exception

            _log = New KeyLog
            Wait.BLL.Wait.Close()
            Dim titulo As String = "Erros BaixaIntegralAP SINC"
            msgLog = "Erro no processo " & vbNewLine + ex.Message + vbNewLine + ex.StackTrace + "|" & System.Environment.UserName & "|" & FormatDateTime(Date.Now, Microsoft.VisualBasic.DateFormat.GeneralDate)
            _log.Log("C:\JOIN\LOG\", msgLog, titulo)
            _log = Nothing
        Finally

            ' The business object is cleared whether or not the deletion worked.
            _ExcluirAPagar = Nothing

        End Try
        tonomeiodeumaconversacombubble = False
        Return retorno


    End Function

    ''' <summary>
    ''' Handles a partial payment by storing nSaldo as the payable's new balance. The caller must
    ''' supply the remaining amount, not the amount paid. The return value follows the same rules as
    ''' BaixaIntegralAP.
    ''' </summary>
    Function BaixaParcialAP(id As Integer, doc As String, cclifor As Integer, ocom As String, id_Bubble As String, datos_app As DataTable, nSaldo As Double) As Boolean
        tonomeiodeumaconversacombubble = True
        Dim retorno As Boolean = False
        Try
            _AlterarAPagarBo = New Financeiro.BLL.AlterarAPagarBo
            _Apagar = New Key.Entidades.Apagar
            _Apagar.ID = id
            Dim sal As Double = nSaldo
            _Apagar.Saldo = sal
            _AlterarAPagarBo._Apagar = _Apagar
            retorno = _AlterarAPagarBo.AlterarAPagar()
            If retorno = False Then
                ' As in BaixaIntegralAP, a False result is rethrown only to reach the logging
                ' Catch.
                Throw New Financeiro.BLL.ExcluirApagarExceptions("Não conseguimos concluir com êxito esta operação." & vbNewLine & "Alterar movimento de CONTAS À PAGAR do documento  : " + doc.Trim())
            Else

                _log = New KeyLog
                Wait.BLL.Wait.Close()


                Dim CabLog As String
                CabLog = usuario.CUsuario & "-" & usuario.NUsuario & "-" + PreparaStringNFe(FormatDateTime(DateTime.Now, Microsoft.VisualBasic.DateFormat.ShortDate).ToString, True, True)
                msgLog = "Alrerou Contas à Pagar da Operação Documento : " & doc + "|, porque a mesma foi alvo de PAGAMENTO PARCIAL por meio de : " & ocom & ". " & System.Environment.UserName & "|" & FormatDateTime(Date.Now, Microsoft.VisualBasic.DateFormat.GeneralDate)
                _log.Log("C:\JOIN\LOG\", msgLog, CabLog)
                _log = Nothing
            End If

        Catch ex As Exception

            _log = New KeyLog
            Wait.BLL.Wait.Close()
            Dim titulo As String = "Erros BaixaParcialAP SINC"
            msgLog = "Erro no processo " & vbNewLine + ex.Message + vbNewLine + ex.StackTrace + "|" & System.Environment.UserName & "|" & FormatDateTime(Date.Now, Microsoft.VisualBasic.DateFormat.GeneralDate)
            _log.Log("C:\JOIN\LOG\", msgLog, titulo)
            _log = Nothing
        Finally

            _AlterarAPagarBo = Nothing

        End Try
        tonomeiodeumaconversacombubble = False
        Return retorno


    End Function

    ''' <summary>
    ''' Waits at most timeOut milliseconds. If the task has not finished, AndAlso short-circuits and
    ''' False is returned without blocking on Result.
    ''' </summary>
    Public Shared Function CheckForInternetConnection(Optional timeOut As Integer = 3000) As Boolean

        Dim fromResult = CheckForInternetConnectionTask(timeOut)
        Return fromResult.Wait(timeOut) AndAlso fromResult.Result


    End Function

    ''' <summary>
    ''' Reports only whether the OS sees an available network interface, not whether any host is
    ''' reachable. Any exception inside the task gives False.
    ''' </summary>
    Public Shared Function CheckForInternetConnectionTask(Optional timeOut As Integer = 3000) As Task(Of Boolean)

        Return Task.Factory.StartNew(
            Function()
                Try

                    If (Not System.Net.NetworkInformation.NetworkInterface.GetIsNetworkAvailable()) Then
                        Return False
                    End If
                    Return True

                Catch
                    Return False
                End Try
            End Function)


    End Function

    Private Sub CopyDatatableToAccess(dt As DataTable, AccsessAddress As String, TableName As String)

        Try
            Dim sConnStr As String = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" _
                   & AccsessAddress & ";Persist Security Info=False;"
            Dim oConn As OleDbConnection = New OleDbConnection(sConnStr)
            Dim sSQL As String = "SELECT <field1>, <field2> and so on FROM <table>" & TableName
            Dim oDa As New OleDbDataAdapter(sSQL, oConn)
            Dim objCB As OleDbCommandBuilder = New OleDbCommandBuilder(oDa)
            oDa.InsertCommand = objCB.GetInsertCommand
            oDa.UpdateCommand = objCB.GetUpdateCommand
            ' Rows of the copy left Unchanged are marked Added so Update issues inserts for them;
            ' rows already Added or Modified keep their state.
            Dim newtable As DataTable = dt.Copy
            For Each row As DataRow In newtable.Rows
                If (row.RowState = DataRowState.Unchanged) Then
                    row.SetAdded()
                End If
            Next

            oDa.Update(newtable)
        Catch ex As Exception
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' The serialized array as the bulk endpoints take it: one object per line instead of a JSON
    ''' array. For example, [{"a":1},{"a":2}] becomes {"a":1} and {"a":2} on separate lines.
    ''' Each element is written out whole, so brackets inside values are kept.
    ''' </summary>
    Private Shared Function UmObjetoPorLinha(dados As Object) As String
        ' Input that does not serialize to a JSON array is returned as its single serialized
        ' value.
        Dim body As String = JsonConvert.SerializeObject(dados)
        Dim tok = Newtonsoft.Json.Linq.JToken.Parse(body)
        If tok.Type = Newtonsoft.Json.Linq.JTokenType.Array Then
            body = String.Join(vbNewLine, tok.Children().Select(Function(t) t.ToString(Formatting.None)))
        End If
        Return body
    End Function

    ''' <summary>
    ''' Sends a product batch to the remote bulk endpoint and, on success, marks local products as
    ''' synced. The outcome is left in retornoBulk, sreponsea and strResponse rather than returned.
    ''' </summary>
    Sub Adiciona_Produtos_BULK_SIC(bodystr As Object)
        retornoBulk = False
        Try
            ' The probe runs only when temInternet is not already True. A failed probe exits
            ' before the busy flag is set, leaving retornoBulk False.
            If temInternet = True Then
            Else
                Dim havemos As Boolean = Unimake.Net.Utility.HasInternetConnection(3)
                If havemos = False Then
                    retorno = False
                    Exit Sub
                End If
            End If

            tonomeiodeumaconversacombubble = True


            Dim urlx = ""
            If versaoTeste Then
                urlx = "version-test/"
            End If
            Dim optionz = New RestClientOptions(My.Settings.Url_app_sistema) With {
                .MaxTimeout = -1
            }
            Dim client2 = New RestClient(optionz)
            ' The base setting is concatenated directly, so it must end with a slash. With
            ' versaoTeste the path becomes version-test/api/1.1/obj/produto/bulk.
            Dim request = New RestRequest(My.Settings.Url_app_sistema & urlx & "api/1.1/obj/produto/bulk", Method.Post)
            request.AddHeader("Authorization", "Bearer " & My.Settings.ApiToken)
            ' Plain text is used because the body is newline-separated JSON objects, not one JSON
            ' array.
            request.AddHeader("Content-Type", "text/plain")
            Dim body As String = UmObjetoPorLinha(bodystr)
            request.AddParameter("text/plain", body, ParameterType.RequestBody)
            sreponsea = client2.Execute(request)
            strResponse = sreponsea.Content

            If sreponsea IsNot Nothing Then
                If (sreponsea.IsSuccessful) Then
                    ' Success needs both a successful HTTP status and the absence of the text
                    ' "error" anywhere in the response body.
                    If Not (sreponsea.Content.Contains("error")) Then
                        retornoBulk = True
                        ' Marks the 100 lowest-CProd products still flagged Sinc = False as
                        ' synced. This matches the posted batch only if the caller sent those same
                        ' products. The returned value is not used.
                        Dim vc = AtualizaProdutosSINC("UPDATE(SELECT TOP 100 SINC ,Cprod From PRODUTO Where Sinc = False  Order By CProd ASC) As a SET a.SINC = true")
                    Else
                        retornoBulk = False
                    End If

                End If
            End If


        Catch ex As Exception
            ' The error log includes the last response body alongside the exception, to show what
            ' the endpoint answered.
            _log = New KeyLog
            Wait.BLL.Wait.Close()
            Dim titulo As String = "Erros Adiciona_Produtos_BULK_SIC SINC"
            msgLog = "Erro no processo " & vbNewLine + strResponse + vbNewLine + vbNewLine + ex.Message + vbNewLine + ex.StackTrace + "|" & System.Environment.UserName & "|" & FormatDateTime(Date.Now, Microsoft.VisualBasic.DateFormat.GeneralDate)
            _log.Log("C:\JOIN\LOG\", msgLog, titulo)
            _log = Nothing
        End Try
        ' Reached after success or a caught error, so the busy flag is cleared in both cases.
        tonomeiodeumaconversacombubble = False

    End Sub

End Class
