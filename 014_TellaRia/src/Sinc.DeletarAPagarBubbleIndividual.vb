' Removes one payable settlement from sync. It deletes the local MySQL row in sinc_apagar_baixa,
' then deletes or patches the matching apagar_erp object on the remote sync service. The shared
' flag tonomeiodeumaconversacombubble is raised on entry and lowered on each exit path, so other
' code can see that an exchange is under way. A failed connectivity check or MySQL open returns
' early with retorno False. The ERP lookup chooses the remote verb, and exceptions are logged to a
' file instead of reaching the caller.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Net
Imports System.Windows.Forms
Imports Financeiro.BLL
Imports GENERIC.BLL
Imports Key.Entidades
Imports Key.LOG
Imports MySql.Data.MySqlClient
Imports Newtonsoft.Json
Imports RestSharp
Imports Wait.BLL

Partial Public Class Sinc

    ''' <summary>
    ''' Async Sub, so callers cannot await it or see its exceptions; outcomes show only in shared
    ''' fields such as retorno and tosemConexaoComServidorMysql and in the log file.
    ''' </summary>
    Public Async Sub Deletar_ApagarBubbleMysql_INDI(ByVal id_Bubble As String, ByVal id_areceber As Integer) 'ok
        Try
            tonomeiodeumaconversacombubble = True
            ' The connectivity probe runs only when temInternet is False, and only then are the
            ' debug MySQL address and port applied for an assembly run from the SOLAR.MENU debug
            ' folder.
            If Not temInternet Then
                Dim pastaMYSQL As String = IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location.Trim.ToUpper)
                If pastaMYSQL.Contains("\SOLAR.MENU\BIN\DEBUG") Then
                    ipservidorMYSQL = My.Settings.MysqlIpDebug
                    portansql = My.Settings.MysqlPortaDebug
                End If
                Dim resultnetInternet As Boolean = Await CheckForInternetConnectionAsync()
                If resultnetInternet = False Then
                    retorno = False
                    tonomeiodeumaconversacombubble = False
                    Return
                End If
            End If
            'Fim da verificação
            ServicePointManager.Expect100Continue = True
            ' ServicePointManager settings are process-wide, so they also apply to HTTP
            ' connections made later elsewhere in the application.
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
            Dim conMY As New MySqlConnection("server=" & ipservidorMYSQL & ";Port=" & portansql & ";Database=" & nomeBancodeDados & ";Uid=" & usuarioBancodeDados & ";Pwd=" & senhaBancodeDados & ";AllowUserVariables=True;connection timeout=" & tempoparaEsperarConexaoMysql)
            Try
                conMY.Open()
                tosemConexaoComServidorMysql = False
            Catch ex As Exception
                ' A failed open is recorded in the shared flag and ends the method before either
                ' table is touched.
                tosemConexaoComServidorMysql = True
                retorno = False
                tonomeiodeumaconversacombubble = False
                Return
            End Try
            Dim retornoQuery As Integer
            Dim dt As DataTable

            Dim obter_BubbleAreceberBaixadasContasAReceberPorId = New Financeiro.BLL.ObterRelacaoContasAPagarBo()
            Dim temRegisto As Boolean = False
            Try
                dt = New DataTable
                ' Looks up the receivable id through the payables query. An exception here is
                ' rethrown to the outer Catch, so neither record is deleted.
                dt = obter_BubbleAreceberBaixadasContasAReceberPorId.ObterRelacaoContasAPagar(0, "", "", Nothing, Nothing, 0, "", "", Nothing, Nothing, Nothing, 0, "", "", "", "", "", 0.0, "DVenc", id_areceber, Nothing, 0, "", False, "", "", True, 0, False)
                obter_BubbleAreceberBaixadasContasAReceberPorId = Nothing
                ' temRegisto is True when the ERP still holds the receivable; it decides between
                ' the remote DELETE and the PATCH below.
                If dt.Rows.Count > 0 Then
                    temRegisto = True
                End If
            Catch ex As Exception
                Throw
            End Try

            Dim prefix_version As String = ""
            ' For example, with versaoTeste True and id_Bubble "123", the DELETE path becomes the
            ' service URL followed by version-test/api/1.1/obj/apagar_erp/123.
            If versaoTeste Then
                prefix_version = "version-test/"
            End If

            ' The local sync row is removed before either remote call, so it is gone even if the
            ' remote request fails.
            Using cmd As MySqlCommand = conMY.CreateCommand()
                'apaga na tabela sinc_apagar_baixa
                cmd.CommandText = "DELETE FROM sinc_apagar_baixa WHERE id_bubble = @id_bubble"
                cmd.Parameters.AddWithValue("@id_bubble", id_Bubble)
                retornoQuery = cmd.ExecuteNonQuery()
            End Using

            Dim options = New RestClientOptions(My.Settings.Url_app_sinc_service) With {
                                .MaxTimeout = -1
                                }
            Dim iduNicoBubble = id_Bubble

            'apaga na tabela apagar baixa do bubble
            If Not temRegisto Then
                Dim client = New RestClient(options)
                Dim request = New RestRequest(My.Settings.Url_app_sinc_service & prefix_version & "api/1.1/obj/apagar_erp/" & iduNicoBubble, Method.Delete)
                request.AddHeader("Authorization", "Bearer " & My.Settings.ApiToken)
                Dim response As RestResponse = Await client.ExecuteAsync(request)
            End If

            If temRegisto Then
                Dim client = New RestClient(options)
                Dim request = New RestRequest(My.Settings.Url_app_sinc_service & prefix_version & "/api/1.1/obj/apagar_erp/" & iduNicoBubble, Method.Patch)
                request.AddHeader("Authorization", "Bearer " & My.Settings.ApiToken)
                ' The PATCH sends sinc=False as a multipart form field, so the remote object is
                ' kept with its sinc field set to False instead of being deleted.
                request.AlwaysMultipartFormData = True
                Try
                    request.AddParameter("sinc", False)
                Catch ex As Exception
                End Try

                Dim response As RestResponse = Await client.ExecuteAsync(request)
            End If



            ' TestCorrect runs while conMY is still open; the connection is closed only after it
            ' returns.
            Await TestCorrect()

            conMY.Close()
            tosemConexaoComServidorMysql = False
        Catch ex As Exception
            _log = New KeyLog
            Wait.BLL.Wait.Close()

            Dim funcao = "Erros Deletar_ApagarBubbleMysql SINC"
            ' The entry joins strResponse, the exception message and stack trace, the Windows user
            ' name and the current time, and is written under C:\JOIN\LOG\ with the label in
            ' funcao.
            msgLog = "Erro no processo " & vbCrLf & strResponse & vbCrLf & vbCrLf & ex.Message & vbCrLf & ex.StackTrace & "|" & Environment.UserName & "|" & FormatDateTime(Now, Microsoft.VisualBasic.DateFormat.GeneralDate)
            _log.Log("C:\JOIN\LOG\", msgLog, funcao)
            _log = Nothing
        End Try
        tonomeiodeumaconversacombubble = False
    End Sub
End Class
