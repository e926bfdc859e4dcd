' Pulls today's balances from the local financial layer and sends them to a remote record for the
' company, creating that record when none exists and updating it otherwise. SaldosGeral first
' calls ObtemIDSaldosFluxo_BubbleAsync to get the record id, which it keeps in the shared field
' idSaldoGeral. It then reads each balance table, turns decimal commas into points, and chooses
' the add or update call by whether that id is still empty. The shared flag
' tonomeiodeumaconversacombubble is raised while a call runs, and each method clears it as it
' ends. ObtemContas_BubbleAsync uses the same request pattern against the accounts endpoint and
' leaves its result in deSerealizaContas.
Imports System.Net.Mail
Imports System.Windows.Forms
Imports System.Net
Imports Key.Entidades.json
Imports Key.Entidades
Imports Extencoes_Solar.Solar.Extencao
Imports System.Net.Http
Imports System.Data.SqlClient
Imports GENERIC.BLL
Imports Key.BLL
Imports Key.LOG
Imports Loguin.Entidades
Imports Key.Entidades.BLoja
Imports System.Web.Script.Serialization
Imports Newtonsoft.Json
Imports RestSharp
Imports Wait.BLL
Imports Key.Entidades.Bubble
Imports Financeiro.BLL

Partial Public Class Sinc

    ''' <summary>
    ''' Declared as an Async Sub, so callers cannot await it or see how it ended. Errors inside the
    ''' outer Try reach only the log, and execution then continues to the final flag reset.
    ''' </summary>
    Async Sub SaldosGeral()

        ' Raised before the lookup because the lookup sets the flag back to False when it returns.
        tonomeiodeumaconversacombubble = True

        ' The lookup runs only while no id is held. Once idSaldoGeral is filled, later calls skip
        ' the network read and go straight to the update branch.
        If idSaldoGeral = "" Then

            ' The lookup clears the flag when it ends. A failed lookup ends SaldosGeral too, so
            ' no second record is created.
            If Not Await ObtemIDSaldosFluxo_BubbleAsync() Then Exit Sub
            ' Raised again because the lookup has just cleared it, and the balance work below
            ' still belongs to this exchange.
            tonomeiodeumaconversacombubble = True

        End If

        ' All ten values start as the string "0", so a missing or empty table sends zero for that
        ' balance.
        Dim VCX_CAIXA_C = "0", VCX_CAIXA_D = "0", VCX_BANCO_PR = "0", VCX_BANCO_PD = "0", VCX_CAIXA = "0", VCX_COFRE = "0", VCX_COFRE_PT = "0",
               VCX_BANCO = "0", VCX_CHEQUE = "0", VCX_CHEQUE_Perda = "0"


        Dim dt As New DataSet
        Try
            'Tento dar update na tabela SaldosGeral das informacoes disponives

            Dim SD As New Financeiro.BLL.ObterSaldoDisponivelGeralBo()

            ' Runs the synchronous balance query for today on a pool thread so the awaiting thread
            ' is not blocked. The result is a DataSet with one named table per balance.
            dt = Await Task.Run(Function() SD.ObterSaldoDisponivelGeral(Date.Today))

            ' Each table is checked on its own and only its first row is used. A table that is
            ' absent or has no rows leaves its value at "0". CX_COFRE and CX_COFRE_PT both use the
            ' column SaldoCofre, but each reads it from its own table.
            If dt IsNot Nothing Then
                If dt.Tables("CX_CAIXA") IsNot Nothing Then
                    If dt.Tables("CX_CAIXA").Rows.Count > 0 Then
                        VCX_CAIXA = isNumero(dt.Tables("CX_CAIXA").Rows(0).Item("SaldoCaixa").ToString())
                    End If
                End If
                If dt.Tables("CX_COFRE") IsNot Nothing Then
                    If dt.Tables("CX_COFRE").Rows.Count > 0 Then
                        VCX_COFRE = isNumero(dt.Tables("CX_COFRE").Rows(0).Item("SaldoCofre").ToString())
                    End If
                End If

                If dt.Tables("CX_COFRE_PT") IsNot Nothing Then
                    If dt.Tables("CX_COFRE_PT").Rows.Count > 0 Then
                        VCX_COFRE_PT = isNumero(dt.Tables("CX_COFRE_PT").Rows(0).Item("SaldoCofre").ToString())
                    End If
                End If

                If dt.Tables("CX_BANCO") IsNot Nothing Then
                    If dt.Tables("CX_BANCO").Rows.Count > 0 Then
                        VCX_BANCO = isNumero(dt.Tables("CX_BANCO").Rows(0).Item("SaldoBanco").ToString())
                    End If
                End If

                If dt.Tables("CX_CHEQUE") IsNot Nothing Then
                    If dt.Tables("CX_CHEQUE").Rows.Count > 0 Then
                        ' One row of the cheque table supplies two values: the total and the lost
                        ' amount.
                        VCX_CHEQUE = isNumero(dt.Tables("CX_CHEQUE").Rows(0).Item("SomaDeValorTotal").ToString())
                        VCX_CHEQUE_Perda = isNumero(dt.Tables("CX_CHEQUE").Rows(0).Item("SomaDeValorPerdido").ToString())
                    End If
                End If


                ' CX_BANCO_PD takes the debit sum and CX_BANCO_PR the credit sum. The CX_CAIXA_D
                ' and CX_CAIXA_C pair below splits the same way.
                If dt.Tables("CX_BANCO_PD") IsNot Nothing Then
                    If dt.Tables("CX_BANCO_PD").Rows.Count > 0 Then
                        VCX_BANCO_PD = isNumero(dt.Tables("CX_BANCO_PD").Rows(0).Item("SomaDeDebito").ToString())
                    End If
                End If
                If dt.Tables("CX_BANCO_PR") IsNot Nothing Then
                    If dt.Tables("CX_BANCO_PR").Rows.Count > 0 Then
                        VCX_BANCO_PR = isNumero(dt.Tables("CX_BANCO_PR").Rows(0).Item("SomaDeCredito").ToString())
                    End If
                End If

                If dt.Tables("CX_CAIXA_D") IsNot Nothing Then
                    If dt.Tables("CX_CAIXA_D").Rows.Count > 0 Then
                        VCX_CAIXA_D = isNumero(dt.Tables("CX_CAIXA_D").Rows(0).Item("SomaDeDebito").ToString())
                    End If
                End If
                If dt.Tables("CX_CAIXA_C") IsNot Nothing Then
                    If dt.Tables("CX_CAIXA_C").Rows.Count > 0 Then
                        VCX_CAIXA_C = isNumero(dt.Tables("CX_CAIXA_C").Rows(0).Item("SomaDeCredito").ToString())
                    End If
                End If
            End If

            SD = Nothing

            ' This branch depends on the lookup above. The lookup succeeded, so an empty id means
            ' no record exists yet.
            If idSaldoGeral = "" Then

                Try
                    ' Decimal commas become points before sending, so "1234,56" becomes "1234.56".
                    ' A value that already uses a point passes through unchanged.
                    VCX_BANCO = VCX_BANCO.ToString.Replace(",", ".")
                    VCX_BANCO_PD = VCX_BANCO_PD.ToString.Replace(",", ".")
                    VCX_BANCO_PR = VCX_BANCO_PR.ToString.Replace(",", ".")

                    VCX_CAIXA = VCX_CAIXA.ToString.Replace(",", ".")
                    VCX_CAIXA_D = VCX_CAIXA_D.ToString.Replace(",", ".")
                    VCX_CAIXA_C = VCX_CAIXA_C.ToString.Replace(",", ".")
                    VCX_CHEQUE = VCX_CHEQUE.ToString.Replace(",", ".")

                    VCX_COFRE = VCX_COFRE.ToString.Replace(",", ".")
                    VCX_COFRE_PT = VCX_COFRE_PT.ToString.Replace(",", ".")
                    VCX_CHEQUE_Perda = VCX_CHEQUE_Perda.ToString.Replace(",", ".")
                Catch ex As Exception

                End Try

                ' All twelve arguments are positional strings, so swapping two of them would not
                ' be caught. Atualizo_SALDOGeralINC below takes the same list in the same order.
                ' On this branch idSaldoGeral is passed while still empty.
                Adiciona_SALDOGeralINC(VCX_BANCO, VCX_BANCO_PD, VCX_BANCO_PR, VCX_CAIXA, VCX_CAIXA_D, VCX_CAIXA_C, VCX_CHEQUE, VCX_COFRE, oIDdaEmpresaBubble, idSaldoGeral, VCX_COFRE_PT, VCX_CHEQUE_Perda)

            Else
                Try

                    VCX_BANCO = VCX_BANCO.ToString.Replace(",", ".")
                    VCX_BANCO_PD = VCX_BANCO_PD.ToString.Replace(",", ".")
                    VCX_BANCO_PR = VCX_BANCO_PR.ToString.Replace(",", ".")

                    VCX_CAIXA = VCX_CAIXA.ToString.Replace(",", ".")
                    VCX_CAIXA_D = VCX_CAIXA_D.ToString.Replace(",", ".")
                    VCX_CAIXA_C = VCX_CAIXA_C.ToString.Replace(",", ".")
                    VCX_CHEQUE = VCX_CHEQUE.ToString.Replace(",", ".")

                    VCX_COFRE = VCX_COFRE.ToString.Replace(",", ".")
                    VCX_COFRE_PT = VCX_COFRE_PT.ToString.Replace(",", ".")
                    VCX_CHEQUE_Perda = VCX_CHEQUE_Perda.ToString.Replace(",", ".")

                Catch ex As Exception

                End Try
                ' Same twelve arguments as the create call, but here idSaldoGeral is filled and
                ' identifies the record being updated.
                Atualizo_SALDOGeralINC(VCX_BANCO, VCX_BANCO_PD, VCX_BANCO_PR, VCX_CAIXA, VCX_CAIXA_D, VCX_CAIXA_C, VCX_CHEQUE, VCX_COFRE, oIDdaEmpresaBubble, idSaldoGeral, VCX_COFRE_PT, VCX_CHEQUE_Perda)
            End If

        Catch ex As Exception

            ' Any failure while reading, converting or sending ends up here. The wait indicator is
            ' closed, and the message, stack trace, Windows user name and current time are written
            ' to the fixed log folder. If logging fails, one more attempt is made and its own
            ' errors are swallowed, so nothing leaves this handler.
            Try
                _log = New KeyLog()
                Wait.BLL.Wait.Close()
                Dim CurrentClass As String = "Erros SaldosGeral SINC"
                msgLog = "Erro no processo " + vbNewLine + ex.Message + vbNewLine + ex.StackTrace + "|" & System.Environment.UserName & "|" & FormatDateTime(DateTime.Now, Microsoft.VisualBasic.DateFormat.GeneralDate)
                _log.Log("C:\JOIN\LOG\", msgLog, CurrentClass)

                _log = Nothing
            Catch ex2 As Exception
                Try
                    _log = New KeyLog()
                    Wait.BLL.Wait.Close()
                    Dim CurrentClass As String = "Erros SaldosGeral SINC"
                    msgLog = "Erro no processo " + vbNewLine + ex.Message + vbNewLine + ex.StackTrace + "|" & System.Environment.UserName & "|" & FormatDateTime(DateTime.Now, Microsoft.VisualBasic.DateFormat.GeneralDate)
                    _log.Log("C:\JOIN\LOG\", msgLog, CurrentClass)
                Catch
                End Try
                _log = Nothing
            End Try

        End Try

        ' Reached after both the success path and the logged-error path.
        tonomeiodeumaconversacombubble = False
    End Sub

    ''' <summary>
    ''' Stores the id of the company's first balance record in idSaldoGeral. Returns False when
    ''' offline, on an exception or on a non-OK status. Returns True once an OK response is read,
    ''' even with no results.
    ''' </summary>
    Async Function ObtemIDSaldosFluxo_BubbleAsync() As Task(Of Boolean)

        ' Set on entry and cleared on every return path below, including the offline exit.
        tonomeiodeumaconversacombubble = True
        Dim Sincronizado As Boolean

        Sincronizado = False


        Try

            ' Both settings are static on ServicePointManager, so they apply process-wide and not
            ' just to this request.
            ServicePointManager.Expect100Continue = True
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12

            ' The connectivity probe runs only when temInternet is False. When it is True, the
            ' request is sent without a check.
            If Not temInternet Then
                Dim temConexao As Boolean = Await CheckForInternetConnectionAsync()
                If Not temConexao Then
                    Sincronizado = False
                    tonomeiodeumaconversacombubble = False
                    Exit Function
                End If
            End If

            ' When versaoTeste is True, the path gains a "version-test/" segment, giving a path
            ' like version-test/api/1.1/obj/saldos after the base URL.
            Dim versao = ""
            If versaoTeste = True Then
                versao = "version-test/"
            End If

            ' A MaxTimeout of -1 sets no client-side limit, so the await lasts until the server
            ' answers or the connection fails.
            Dim client As New RestClient(New RestClientOptions(My.Settings.Url_app_backend) With {.MaxTimeout = -1})

            ' The constraints query keeps only saldos whose empresa field equals
            ' oIDdaEmpresaBubble. The JSON array is assembled by string concatenation around that
            ' id.
            Dim request As New RestRequest(My.Settings.Url_app_backend & versao & "api/1.1/obj/saldos?constraints=[{""key"":""empresa"",""constraint_type"":""equals"",""value"":""" & oIDdaEmpresaBubble & """}]", Method.Get)

            request.AddHeader("Authorization", "Bearer " & My.Settings.ApiToken)


            Dim response = Await client.ExecuteAsync(request)


            ' The raw body is stored before parsing so the catch block can include it in the log
            ' when deserialization throws.
            strResponse = response.Content

            If response.StatusCode = System.Net.HttpStatusCode.OK Then

                If response.StatusCode = System.Net.HttpStatusCode.OK Then

                    Dim str = Newtonsoft.Json.JsonConvert.SerializeObject(response.Content)

                    ' Only the first result's _id is kept, and any further matches are ignored. An
                    ' empty results list leaves idSaldoGeral as it was, and SaldosGeral then reads
                    ' an empty id as meaning no record and creates one.
                    deSerealizaSaldoGeral = JsonConvert.DeserializeObject(Of Saldos.Root)(response.Content)

                    If Not deSerealizaSaldoGeral Is Nothing Then
                        If Not deSerealizaSaldoGeral.response.results.Count <= 0 Then

                            idSaldoGeral = deSerealizaSaldoGeral.response.results(0)._id.ToString

                        End If

                    End If

                    ' Set only inside the OK branch, so a 404 or 500 returns False even though no
                    ' exception was thrown.
                    Sincronizado = True

                End If
            End If

            Console.WriteLine(response.Content)

        Catch ex As Exception

            _log = New KeyLog()
            Wait.BLL.Wait.Close()
            Dim CurrentClass As String = "Erros ObtemIDSaldosFluxo_BubbleAsync SINC"
            ' strResponse is shared, so if the exception comes before this request's body is
            ' stored, the log shows the body from an earlier call.
            msgLog = "Erro no processo " + vbNewLine + strResponse + vbNewLine + vbNewLine + ex.Message + vbNewLine + ex.StackTrace + "|" & System.Environment.UserName & "|" & FormatDateTime(DateTime.Now, Microsoft.VisualBasic.DateFormat.GeneralDate)
            _log.Log("C:\JOIN\LOG\", msgLog, CurrentClass)

            _log = Nothing
        End Try

        tonomeiodeumaconversacombubble = False

        Return Sincronizado

    End Function

    ''' <summary>
    ''' Fills deSerealizaContas with the company's accounts. On a non-OK status the previous value
    ''' is left in place. Returns False when offline or on an exception, and True once the request
    ''' completes.
    ''' </summary>
    Async Function ObtemContas_BubbleAsync() As Task(Of Boolean)

        ' Same flag handling, connectivity probe and request layout as the lookup above, aimed at
        ' the contas endpoint.
        tonomeiodeumaconversacombubble = True
        Dim Sincronizado As Boolean

        Sincronizado = False


        Try

            ServicePointManager.Expect100Continue = True
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12

            If Not temInternet Then
                Dim temConexao As Boolean = Await CheckForInternetConnectionAsync()
                If Not temConexao Then
                    Sincronizado = False
                    tonomeiodeumaconversacombubble = False
                    Exit Function
                End If
            End If

            Dim versao = ""
            If versaoTeste = True Then
                versao = "version-test/"
            End If

            Dim client As New RestClient(New RestClientOptions(My.Settings.Url_app_backend) With {.MaxTimeout = -1})

            Dim request As New RestRequest(My.Settings.Url_app_backend & versao & "api/1.1/obj/contas?constraints=[{""key"":""empresa"",""constraint_type"":""equals"",""value"":""" & oIDdaEmpresaBubble & """}]", Method.Get)

            request.AddHeader("Authorization", "Bearer " & My.Settings.ApiToken)


            Dim response = Await client.ExecuteAsync(request)


            strResponse = response.Content

            If response.StatusCode = System.Net.HttpStatusCode.OK Then

                If response.StatusCode = System.Net.HttpStatusCode.OK Then

                    Dim str = Newtonsoft.Json.JsonConvert.SerializeObject(response.Content)

                    ' deSerealizaContas is replaced only on an OK status. Nothing here inspects
                    ' the results, so callers read the list from that field.
                    deSerealizaContas = JsonConvert.DeserializeObject(Of Contas.Root)(response.Content)

                End If
            End If

            Console.WriteLine(response.Content)

            Sincronizado = True

        Catch ex As Exception

            _log = New KeyLog()
            Wait.BLL.Wait.Close()
            Dim CurrentClass As String = "Erros ObtemContas_BubbleAsync SINC"
            msgLog = "Erro no processo " + vbNewLine + strResponse + vbNewLine + vbNewLine + ex.Message + vbNewLine + ex.StackTrace + "|" & System.Environment.UserName & "|" & FormatDateTime(DateTime.Now, Microsoft.VisualBasic.DateFormat.GeneralDate)
            _log.Log("C:\JOIN\LOG\", msgLog, CurrentClass)

            _log = Nothing
        End Try

        tonomeiodeumaconversacombubble = False

        Return Sincronizado

    End Function

End Class
