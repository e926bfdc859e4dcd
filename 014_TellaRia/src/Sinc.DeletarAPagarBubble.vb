' Removes payable and receivable records from the local MySQL sync table and from the remote ERP
' API at Url_erp_sync. Deletar_ApagarBubbleMysql walks a table of rows. For each row it checks the
' local payables data, deletes the row's local sync record, then either deletes or PATCHes the
' remote apagar_erp object. Deletar_AreceberporID looks up one receivable through the shared
' desSerealizaAreceber result and deletes its remote areceber_erp object. Both methods keep
' tonomeiodeumaconversacombubble True while they run, report connectivity failures through
' retorno, await TestCorrect at the end and write any exception to a log file.
Imports System.IO
Imports System.Net
Imports MySql.Data.MySqlClient
Imports Financeiro.BLL
Imports RestSharp

Partial Public Class Sinc

    ''' <summary>
    ''' datos_app is late bound and must expose Rows whose items have id_areceber and id_bubble
    ''' columns.
    ''' </summary>
    Public Async Function Deletar_ApagarBubbleMysql(datos_app As Object) As Task
        Dim contasAPagarBO As ObterRelacaoContasAPagarBo
        tonomeiodeumaconversacombubble = True
        Try

            ' The connectivity probe runs only when temInternet is False. A failed probe sets
            ' retorno to False, clears the flag and returns without logging.
            If temInternet = False Then

                Dim pp As String = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location.Trim.ToUpper)

                ' The executable path is upper-cased before the Contains check, so a debug build
                ' folder matches in any letter case and switches the MySQL host and port to the
                ' debug settings.
                If pp.Contains("\SOLAR.MENU\BIN\DEBUG") Then
                    ipservidorMYSQL = My.Settings.MysqlIpDebug
                    portansql = My.Settings.MysqlPortaDebug

                End If

                Dim ret As Boolean = Await Me.CheckForInternetConnectionAsync
                If ret = False Then
                    retorno = False 'Infelizmente, você não está conectado à Internet. 
                    tonomeiodeumaconversacombubble = False
                    Exit Function
                End If
            End If

            ' ServicePointManager settings are process-wide, so TLS 1.2 also applies to every
            ' other connection this process opens.
            ServicePointManager.Expect100Continue = True
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12

            Dim connectionMySQL As MySqlConnection
            connectionMySQL = New MySqlConnection("server=" & ipservidorMYSQL & ";" _
                    & "Port=" & portansql & ";" _
                    & "Database=" & nomeBancodeDados & ";" _
                    & "Uid=" & usuarioBancodeDados & ";" _
                    & "Pwd=" & senhaBancodeDados _
                    & ";AllowUserVariables=True;" _
                    & "connection timeout=" & tempoparaEsperarConexaoMysql)

            Try
                ' If the connection fails to open, the method marks the server unreachable, sets
                ' retorno to False and exits without writing to the error log.
                connectionMySQL.Open()
                tosemConexaoComServidorMysql = False

            Catch ex As Exception

                tosemConexaoComServidorMysql = True
                retorno = False
                tonomeiodeumaconversacombubble = False
                Exit Function
            End Try

            For Each row As DataRow In datos_app.Rows

                ' Rows whose id_areceber is zero or negative are skipped entirely, with no local
                ' delete and no remote call.
                If row("id_areceber") > 0 Then
                    contasAPagarBO = New ObterRelacaoContasAPagarBo

                    Dim is_apagarerp As Boolean = False
                    ' If the lookup throws, the error is rethrown and ends the loop before that
                    ' row's records are deleted.
                    Try
                        Dim aReceberDt As DataTable = New DataTable
                        ' The row's id_areceber is passed as the lookup key. Any returned row sets
                        ' is_apagarerp, which selects PATCH instead of DELETE below.
                        aReceberDt = contasAPagarBO.ObterRelacaoContasAPagar(0, "", "", Nothing, Nothing, 0, "", "", Nothing, Nothing, Nothing, 0, "", "", "", "", "", 0, "DVenc", row("id_areceber"), Nothing, 0, "", False, "", "", True, 0, False)

                        contasAPagarBO = Nothing

                        If aReceberDt.Rows.Count > 0 Then
                            is_apagarerp = True
                        End If

                    Catch ex As Exception
                        Throw
                    End Try

                    Dim versaoTeste_texto As String = ""
                    ' With versaoTeste set, the request path becomes base URL +
                    ' "version-test/api/1.1/obj/apagar_erp/" + id_bubble.
                    If versaoTeste = True Then
                        versaoTeste_texto = "version-test/"
                    End If

                    Using cmdtat = connectionMySQL.CreateCommand

                        ' The local sync row is deleted before the remote call and on both
                        ' branches, so it is gone even if the remote request later fails.
                        cmdtat.CommandText = "DELETE FROM sinc_apagar_baixa WHERE id_bubble = @id_bubble"
                        cmdtat.Parameters.AddWithValue("@id_bubble", row("id_bubble"))
                        Dim deleteRows As Integer = cmdtat.ExecuteNonQuery()

                    End Using

                    Dim options As New RestClientOptions(My.Settings.Url_erp_sync) With {
                       .MaxTimeout = -1
                       }

                    Dim _id_bubble As String = row("id_bubble")

                    ' The response is not inspected, so a failed remote delete does not stop the
                    ' loop.
                    If Not is_apagarerp Then

                        Dim client As New RestClient(options)
                        Dim request As New RestRequest(My.Settings.Url_erp_sync & versaoTeste_texto & "api/1.1/obj/apagar_erp/" & _id_bubble, Method.Delete)
                        request.AddHeader("Authorization", "Bearer " & My.Settings.ApiToken)
                        Dim response As RestResponse = Await client.ExecuteAsync(request)

                    End If

                    'Testa se veio registro 
                    If is_apagarerp Then

                        ' The remote object is kept, and its sinc field is sent as False in a
                        ' multipart form body.
                        Dim client As New RestClient(options)
                        Dim request As New RestRequest(My.Settings.Url_erp_sync & versaoTeste_texto & "api/1.1/obj/apagar_erp/" & _id_bubble, Method.Patch)
                        request.AddHeader("Authorization", "Bearer " & My.Settings.ApiToken)
                        request.AlwaysMultipartFormData = True

                        Try
                            request.AddParameter("sinc", False)
                        Catch ex As Exception

                        End Try

                        Dim response As RestResponse = Await client.ExecuteAsync(request)

                    End If

                End If

            Next

            ' TestCorrect runs once after all rows are processed, and the connection is closed
            ' only on this successful path.
            Await Me.TestCorrect()

            connectionMySQL.Close()
            tosemConexaoComServidorMysql = False

        Catch ex As Exception

            ' The error log entry combines the last strResponse, the exception message and stack
            ' trace, the Windows user and the current time. It also closes the wait dialog.
            _log = New Key.LOG.KeyLog
            Wait.BLL.Wait.Close()

            Dim RotinaOrigem As String = "Erros Deletar_ApagarBubbleMysql SINC"

            msgLog = "Erro no processo " & vbNewLine & strResponse & vbNewLine & vbNewLine & ex.Message & vbNewLine & ex.StackTrace & "|" & System.Environment.UserName & "|" & FormatDateTime(Date.Now, Microsoft.VisualBasic.DateFormat.GeneralDate)

            _log.Log("C:\JOIN\LOG\", msgLog, RotinaOrigem)
            _log = Nothing
        Finally

        End Try

        ' The flag is cleared after both a normal finish and a logged exception.
        tonomeiodeumaconversacombubble = False

    End Function

    ''' <summary>
    ''' id and DOC together drive the first lookup, and deletarmysql is only forwarded to it.
    ''' </summary>
    Public Async Function Deletar_AreceberporID(Optional id As Integer = 0, Optional DOC As String = "", Optional deletarmysql As Boolean = False) As Task

        Try

            tonomeiodeumaconversacombubble = True

            If temInternet = False Then

                Dim ret As Boolean = Await Me.CheckForInternetConnectionAsync
                If ret = False Then
                    retorno = False 'Infelizmente, você não está conectado à Internet. 

                    tonomeiodeumaconversacombubble = False
                    Exit Function
                End If
            End If

            ' The lookup fills the shared desSerealizaAreceber. Reading results(0) throws when
            ' nothing was found, which the empty Catch turns into an empty id_bubble.
            Await Me.ConsultaAreceber_PorID_e_EMPRESA(id, DOC, "", deletarmysql)

            Dim id_bubble As String = ""
            Try
                id_bubble = desSerealizaAreceber.response.results(0)._id
            Catch ex As Exception

            End Try

            ' Fallback: when the combined search finds nothing and a DOC was given, the search is
            ' repeated by DOC alone with id 0. If that still yields nothing, the delete is
            ' skipped.
            If id_bubble.Trim = "" And DOC.Trim <> "" Then

                Await Me.ConsultaAreceber_PorID_e_EMPRESA(0, DOC, "", deletarmysql)

                Try
                    id_bubble = desSerealizaAreceber.response.results(0)._id
                Catch ex As Exception

                End Try

                If id_bubble.Trim = "" Then
                    GoTo Finalizar
                End If

            End If

            Try
                ' This check also covers an id-only call with no DOC: a missing result or a null
                ' _id jumps past the delete.
                If desSerealizaAreceber.response.results(0)._id Is Nothing Then

                    tonomeiodeumaconversacombubble = False
                    GoTo Finalizar

                End If
            Catch ex As Exception

                tonomeiodeumaconversacombubble = False
                GoTo Finalizar
            End Try


            Dim options As New RestClientOptions(My.Settings.Url_erp_sync) With {
                           .MaxTimeout = -1
                           }


            Dim versaoTeste_texto As String = ""
            If versaoTeste = True Then
                versaoTeste_texto = "version-test/"
            End If

            If desSerealizaAreceber Is Nothing Then
                Exit Function
            End If


            Dim client As New RestClient(options)
            ' The delete targets the first result's _id in areceber_erp, and the response is
            ' ignored.
            Dim request As New RestRequest(My.Settings.Url_erp_sync & versaoTeste_texto & "api/1.1/obj/areceber_erp/" & desSerealizaAreceber.response.results(0)._id, Method.Delete)
            request.AddHeader("Authorization", "Bearer " & My.Settings.ApiToken)
            Dim response As RestResponse = Await client.ExecuteAsync(request)

Finalizar:
            ' Finalizar is reached both after the delete and from the skip paths, so TestCorrect
            ' runs in those cases too.
            Await Me.TestCorrect()

        Catch ex As Exception

            _log = New Key.LOG.KeyLog
            Wait.BLL.Wait.Close()

            Dim RotinaOrigem As String = "Erros Deletar_AreceberporID SINC"

            msgLog = "Erro no processo " & vbNewLine & strResponse & vbNewLine & vbNewLine & ex.Message & vbNewLine & ex.StackTrace & "|" & System.Environment.UserName & "|" & FormatDateTime(Date.Now, Microsoft.VisualBasic.DateFormat.GeneralDate)

            _log.Log("C:\JOIN\LOG\", msgLog, RotinaOrigem)
            _log = Nothing
        End Try

        ' The flag is cleared here for both completed and logged-error runs.
        tonomeiodeumaconversacombubble = False


    End Function



End Class
