' Pushes local changes to a remote HTTP data API. It patches person records from a DataTable,
' deletes a product by its looked-up remote id, and removes a receivable's MySQL sync row before
' deleting or patching its remote copy. Each method follows the same pattern: set the shared
' tonomeiodeumaconversacombubble flag, force TLS 1.2, probe connectivity only when temInternet is
' False, send RestSharp requests with the settings bearer token, await TestCorrect, then clear the
' flag. Failures are caught and logged under C:\ERP\LOG\ rather than rethrown, so callers see no
' exception.
Imports System.Data.SqlClient
Imports Key.Entidades
Imports System.Data.OleDb
Imports GENERIC.BLL
Imports Loguin.Entidades
Imports System.IO
Imports Key.LOG
Imports System.Data
Imports RestSharp
Imports System.Net
Imports Newtonsoft.Json
Imports System.Reflection
Imports System.Security.Cryptography
Imports QRCoder
Imports pix_payload_generator.net
Imports Financeiro.BLL
Imports MySql.Data.MySqlClient
Imports Wait.BLL
Imports System.Threading.Tasks

Partial Public Class Sinc


    ''' <summary>
    ''' Each row must carry an _idBuuble column. If the table is left as Nothing, reading Rows
    ''' throws, the outer Catch logs the error, and no request is sent.
    ''' </summary>
    Public Async Function AtualizarPessoaResumido(Optional ByVal dtDadosAtualizar As DataTable = Nothing) As Task
        ' Expect100Continue and SecurityProtocol are process-wide ServicePointManager settings, so
        ' they also apply to every later HTTP call in the application.
        ServicePointManager.Expect100Continue = True
        Sinc.tonomeiodeumaconversacombubble = True
        System.Net.ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
        Try

            ' The probe runs only while temInternet is False. A failed probe sets retorno to False
            ' and clears the flag itself, because Exit Function skips the clearing at the end.
            If Not temInternet Then
                Dim ConectouComInternet As Boolean = Await CheckForInternetConnectionAsync()
                If ConectouComInternet = False Then
                    retorno = False
                    tonomeiodeumaconversacombubble = False
                    Exit Function
                End If
            End If


            For Each item As DataRow In dtDadosAtualizar.Rows
                Dim idBubble As String = item.Item("_idBuuble").ToString
                Dim tipoAmbiente As String = ""
                ' This segment has no trailing slash because the path below starts with "/". With
                ' versaoTeste True and id abc, the URL is the base setting followed by
                ' version-test/api/1.1/obj/pessoas/abc.
                If versaoTeste = True Then
                    tipoAmbiente = "version-test"
                Else
                    tipoAmbiente = ""
                End If
                ' A new client and request are built for every row.
                Dim options As New RestClientOptions(My.Settings.Url_app_erp_service)
                options.MaxTimeout = -1
                Dim client As New RestClient(options)
                Dim request As New RestRequest(My.Settings.Url_app_erp_service & tipoAmbiente & "/api/1.1/obj/pessoas/" & idBubble, Method.Patch)
                request.AddHeader("Authorization", "Bearer " & My.Settings.ApiToken)
                ' Fields are sent as multipart form data; the third AddParameter argument, True,
                ' asks RestSharp to encode the value.
                request.AlwaysMultipartFormData = True
                ' Each field is added inside its own Try, so a missing column or an unreadable
                ' value is skipped instead of aborting the row. The PATCH then carries only the
                ' fields that were added.
                Try
                    request.AddParameter("cclifor", item.Item("cclifor").ToString, True)
                Catch ex As Exception
                End Try
                Try
                    request.AddParameter("sinc_no_servidor", CType(item.Item("sinc_no_servidor"), String), True)
                Catch ex As Exception
                End Try
                ' The response is not inspected, so an HTTP error status does not stop the loop
                ' and later rows are still sent.
                Dim response2 As RestResponse = Await client.ExecuteAsync(request)
            Next

            Await TestCorrect()
        Catch ex As Exception
            ' The log closes any Wait window and writes the last strResponse, the message, the
            ' stack trace, the user and the time. Execution then falls through to the flag reset
            ' below.
            _log = New KeyLog
            Wait.BLL.Wait.Close()
            Dim site As String = "Erros AtualizarContasAReceber SINC"
            msgLog = "Erro no processo " + vbNewLine + strResponse + vbNewLine + vbNewLine + ex.Message & vbNewLine & ex.StackTrace & "|" & Environment.UserName & "|" & FormatDateTime(Date.Now, Microsoft.VisualBasic.DateFormat.GeneralDate)
            _log.Log("C:\ERP\LOG\", msgLog, site)
            _log = Nothing
        End Try
        ' This line is reached after success and after a logged exception, so the shared flag is
        ' reset on both paths.
        Sinc.tonomeiodeumaconversacombubble = False
    End Function

    Public Async Function Deletar_produto_porID(Cprod As Integer) As Task
        ServicePointManager.Expect100Continue = True
        Sinc.tonomeiodeumaconversacombubble = True
        System.Net.ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
        Try
            If Not temInternet Then
                Dim ConectouComInternet As Boolean = Await CheckForInternetConnectionAsync()
                If ConectouComInternet = False Then
                    retorno = False
                    tonomeiodeumaconversacombubble = False
                    Exit Function
                End If
            End If
            ' The URL below takes the remote id from the first entry of
            ' desSerealizaProduto.response.results, so that shared object must hold the product
            ' once this lookup finishes. An empty list makes results(0) throw, and the Catch logs
            ' it without sending a DELETE.
            Await ConsultaProduto_PorCODIGO_e_EMPRESA(Cprod)

            Dim options As New RestClientOptions(My.Settings.Url_app_erp_service)
            options.MaxTimeout = -1
            Dim tipoAmbiente As String = ""
            If versaoTeste = True Then
                ' This segment ends with "/" because the path below has no leading slash, which
                ' gives the same URL shape as in AtualizarPessoaResumido.
                tipoAmbiente = "version-test/"
            Else
                tipoAmbiente = ""
            End If
            Dim client As New RestClient(options)
            Dim request As New RestRequest(My.Settings.Url_app_erp_service & tipoAmbiente & "api/1.1/obj/produto/" & desSerealizaProduto.response.results(0)._id, Method.Delete)
            request.AddHeader("Authorization", "Bearer " & My.Settings.ApiToken)
            Dim response As RestResponse = Await client.ExecuteAsync(request)
            ' The numeric status, for example 204 or 404, is only printed; nothing in the method
            ' changes based on it.
            Console.WriteLine(CInt(response.StatusCode))

            Await TestCorrect()
        Catch ex As Exception
            _log = New KeyLog
            Wait.BLL.Wait.Close()
            Dim site As String = "Erros Deletar_produto_porID SINC"
            msgLog = "Erro no processo " + vbNewLine + strResponse + vbNewLine + vbNewLine + ex.Message & vbNewLine & ex.StackTrace & "|" & Environment.UserName & "|" & FormatDateTime(Date.Now, Microsoft.VisualBasic.DateFormat.GeneralDate)
            _log.Log("C:\ERP\LOG\", msgLog, site)
            _log = Nothing
        End Try
        Sinc.tonomeiodeumaconversacombubble = False
    End Function

    ''' <summary>
    ''' Because this is an Async Sub, callers cannot await its completion. Its outcome shows only
    ''' through shared fields such as retorno and tosemConexaoComServidorMysql, and through the log.
    ''' </summary>
    Public Async Sub Deletar_AreceberBubbleMysql_INDI(ByVal id_bubble As String, ByVal id_areceber As Integer)
        Sinc.tonomeiodeumaconversacombubble = True
        Try
            ' The assembly path is upper-cased so the Contains test ignores case. When running
            ' from that debug output folder, the MySQL host and port switch to the debug settings.
            Dim dirDaExecucao As String = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location.Trim.ToUpper)

            If dirDaExecucao.Contains("\SOLAR.MENU\BIN\DEBUG") Then
                Sinc.ipservidorMYSQL = My.Settings.MysqlIpDebug
                Sinc.portansql = My.Settings.MysqlPortaDebug
            End If

            If Not temInternet Then
                Dim ConectouComInternet As Boolean = Await CheckForInternetConnectionAsync()
                If ConectouComInternet = False Then
                    retorno = False
                    tonomeiodeumaconversacombubble = False
                    Exit Sub
                End If
            End If
            ServicePointManager.Expect100Continue = True
            System.Net.ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
            ' The server, port, database, user, password and timeout all come from shared fields,
            ' so they must be set before this call.
            Dim con As New MySqlConnection("server=" & Sinc.ipservidorMYSQL & ";Port=" & Sinc.portansql & ";Database=" & nomeBancodeDados & ";Uid=" & usuarioBancodeDados & ";Pwd=" & senhaBancodeDados & ";AllowUserVariables=True;connection timeout=" & tempoparaEsperarConexaoMysql)
            Try
                ' The result of Open is recorded in tosemConexaoComServidorMysql, so other code
                ' can see whether the server was reachable.
                con.Open()
                tosemConexaoComServidorMysql = False
            Catch ex As Exception
                tosemConexaoComServidorMysql = True
                retorno = False
                tonomeiodeumaconversacombubble = False
                GoTo msgErro
            End Try
            ' A non-empty result for id_areceber selects a PATCH of the remote record; an empty
            ' result selects a DELETE.
            Dim rel As New ObterRelacaoContasAReceberBo
            Dim _temqueatualizar As Boolean = False
            ' A lookup error is rethrown to the outer Catch, so neither record is deleted.
            Try
                Dim dadosDoAReceber As New DataTable
                dadosDoAReceber = rel.ObterContasAReceBer(id_areceber)
                rel = Nothing
                If dadosDoAReceber.Rows.Count > 0 Then
                    _temqueatualizar = True

                End If
            Catch ex As Exception
                Throw
            End Try

            Dim tipoAmbiente As String = ""
            If versaoTeste = True Then
                tipoAmbiente = "version-test/"
            Else
                tipoAmbiente = ""
            End If

            ' The sync row is removed by its remote id before any HTTP call, so it is gone even if
            ' the later DELETE or PATCH fails. The id is passed as a query parameter rather than
            ' concatenated into the SQL.
            Dim cmd2 As MySqlCommand = con.CreateCommand
            Dim lines4 As Integer
            Using cmd2
                cmd2.CommandText = "DELETE FROM sinc_areceber_baixa WHERE id_bubble = @id_bubble"
                cmd2.Parameters.AddWithValue("@id_bubble", id_bubble)
                lines4 = cmd2.ExecuteNonQuery()
            End Using

            Dim options As New RestClientOptions(My.Settings.Url_app_erp_service)
            options.MaxTimeout = -1
            Dim idDoBubbleS As String = id_bubble

            ' When the local receivable lookup returned no rows, the remote record is
            ' deleted. Otherwise it is kept and patched with sinc set to False.
            If _temqueatualizar = False Then
                Dim client As New RestClient(options)
                Dim request As New RestRequest(My.Settings.Url_app_erp_service & tipoAmbiente & "api/1.1/obj/areceber_erp/" & idDoBubbleS, Method.Delete)
                request.AddHeader("Authorization", "Bearer " & My.Settings.ApiToken)
                Dim response2 As RestResponse = Await client.ExecuteAsync(request)
            End If
            If _temqueatualizar = True Then
                Dim client As New RestClient(options)
                Dim request As New RestRequest(My.Settings.Url_app_erp_service & tipoAmbiente & "/api/1.1/obj/areceber_erp/" & idDoBubbleS, Method.Patch)
                request.AddHeader("Authorization", "Bearer " & My.Settings.ApiToken)
                request.AlwaysMultipartFormData = True
                Try
                    ' The sinc field is sent as the Boolean False inside the multipart form.
                    request.AddParameter("sinc", False, True)
                Catch ex As Exception
                End Try
                Dim response3 As RestResponse = Await client.ExecuteAsync(request)
            End If


            Await TestCorrect()
            ' The connection stays open across the HTTP calls and TestCorrect, and is closed here
            ' once they complete.
            con.Close()
            tosemConexaoComServidorMysql = False
        Catch ex As Exception
            _log = New KeyLog
            Wait.BLL.Wait.Close()
            Dim site As String = "Erros Deletar_AreceberBubbleMysql SINC"
            msgLog = "Erro no processo " + vbNewLine + strResponse + vbNewLine + vbNewLine + ex.Message & vbNewLine & ex.StackTrace & "|" & Environment.UserName & "|" & FormatDateTime(Date.Now, Microsoft.VisualBasic.DateFormat.GeneralDate)
            _log.Log("C:\ERP\LOG\", msgLog, site)
            _log = Nothing
        End Try
        Sinc.tonomeiodeumaconversacombubble = False
' GoTo msgErro lands here when MySQL cannot be opened; that path clears the flag before the jump.
msgErro:
    End Sub

End Class
