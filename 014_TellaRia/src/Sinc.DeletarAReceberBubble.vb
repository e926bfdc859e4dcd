' Removes a batch of receivable settlements from sync. For each row of datos_app with a positive
' id_areceber, it deletes the local sinc_areceber_baixa row, then deletes or patches the matching
' areceber_erp object on the remote sync service. One MySQL connection is opened up front and
' shared by all rows. The shared flag tonomeiodeumaconversacombubble marks the exchange as in
' progress. A failed connectivity check or connection open returns early with retorno False, and
' any exception stops the batch and is logged rather than thrown.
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
    ''' datos_app is late-bound, so it must expose Rows of DataRow with id_areceber and id_bubble
    ''' columns; a missing column fails at run time and is caught by the outer handler.
    ''' </summary>
    Public Async Function Deletar_AreceberBubbleMysql(datos_app As Object) As Task 'ok
        tonomeiodeumaconversacombubble = True
        Try
            ' Unlike Deletar_ApagarBubbleMysql_INDI, this applies the debug MySQL address and port
            ' on every call from the SOLAR.MENU debug folder, before the connectivity check.
            Dim pastaMYSQL As String = IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location.Trim.ToUpper)
            If pastaMYSQL.Contains("\SOLAR.MENU\BIN\DEBUG") Then
                ipservidorMYSQL = My.Settings.MysqlIpDebug
                portansql = My.Settings.MysqlPortaDebug
            End If
            If Not temInternet Then
                Dim resultnetInternet As Boolean = Await CheckForInternetConnectionAsync()
                If resultnetInternet = False Then
                    retorno = False
                    tonomeiodeumaconversacombubble = False
                    Return
                End If
            End If
            'Fim da verificação
            ServicePointManager.Expect100Continue = True
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
            Dim conMY As New MySqlConnection("server=" & ipservidorMYSQL & ";Port=" & portansql & ";Database=" & nomeBancodeDados & ";Uid=" & usuarioBancodeDados & ";Pwd=" & senhaBancodeDados & ";AllowUserVariables=True;connection timeout=" & tempoparaEsperarConexaoMysql)
            Try
                conMY.Open()
                tosemConexaoComServidorMysql = False
            Catch ex As Exception
                ' A failed open returns before any row is processed, so no local or remote record
                ' is removed.
                tosemConexaoComServidorMysql = True
                retorno = False
                tonomeiodeumaconversacombubble = False
                Return
            End Try
            Dim retornoQuery As Integer

            For Each row As DataRow In datos_app.Rows
                ' Rows whose id_areceber is zero or negative are skipped entirely; a row with
                ' id_areceber 0 keeps both its local and remote records.
                If row.Item("id_areceber") > 0 Then
                    Dim obter_BubbleAreceberBaixadasContasAReceberPorId = New Financeiro.BLL.ObterRelacaoContasAReceberBo()
                    Dim temRegisto As Boolean = False
                    Try
                        Dim dt As New DataTable
                        ' An exception here is rethrown and ends the loop before that row's
                        ' records are deleted.
                        dt = obter_BubbleAreceberBaixadasContasAReceberPorId.ObterContasAReceBer(CInt(row.Item("id_areceber")))
                        obter_BubbleAreceberBaixadasContasAReceberPorId = Nothing
                        ' A found receivable selects the PATCH below; otherwise the remote object
                        ' is deleted.
                        If dt.Rows.Count > 0 Then
                            temRegisto = True
                        End If
                    Catch ex As Exception
                        Throw
                    End Try


                    ' With versaoTeste True and id_bubble "55", the DELETE path is the service URL
                    ' followed by version-test/api/1.1/obj/areceber_erp/55.
                    Dim prefix_version As String = ""
                    If versaoTeste Then
                        prefix_version = "version-test/"
                    End If


                    ' A new command is created for each row and disposed by Using, while the
                    ' connection stays open for the whole loop.
                    Using cmd As MySqlCommand = conMY.CreateCommand()
                        'apaga na tabela sinc_areceber_baixa
                        cmd.CommandText = "DELETE FROM sinc_areceber_baixa WHERE id_bubble = @id_bubble"
                        cmd.Parameters.AddWithValue("@id_bubble", row.Item("id_bubble"))
                        retornoQuery = cmd.ExecuteNonQuery()
                    End Using

                    Dim options = New RestClientOptions(My.Settings.Url_app_sinc_service) With {
                                    .MaxTimeout = -1
                                    }
                    ' CStr converts the id for the URL, while the local DELETE above passes the
                    ' raw column value as its parameter.
                    Dim iduNicoBubble = CStr(row.Item("id_bubble"))

                    'apaga na tabela areceber baixa do bubble
                    If Not temRegisto Then
                        Dim client = New RestClient(options)
                        Dim request = New RestRequest(My.Settings.Url_app_sinc_service & prefix_version & "api/1.1/obj/areceber_erp/" & iduNicoBubble, Method.Delete)
                        request.AddHeader("Authorization", "Bearer " & My.Settings.ApiToken)
                        Dim response As RestResponse = Await client.ExecuteAsync(request)
                    End If

                    If temRegisto Then
                        Dim client = New RestClient(options)
                        Dim request = New RestRequest(My.Settings.Url_app_sinc_service & prefix_version & "/api/1.1/obj/areceber_erp/" & iduNicoBubble, Method.Patch)
                        request.AddHeader("Authorization", "Bearer " & My.Settings.ApiToken)
                        ' sinc=False goes as a multipart form field, so the remote object stays
                        ' with its sinc field set to False.
                        request.AlwaysMultipartFormData = True
                        Try
                            request.AddParameter("sinc", False)
                        Catch ex As Exception
                        End Try

                        Dim response As RestResponse = Await client.ExecuteAsync(request)
                    End If

                End If
            Next

            ' TestCorrect runs once after the whole batch, not once per row, while conMY is still
            ' open.
            Await TestCorrect()

            conMY.Close()
            tosemConexaoComServidorMysql = False
        Catch ex As Exception
            _log = New KeyLog
            Wait.BLL.Wait.Close()

            Dim funcao = "Erros Deletar_AreceberBubbleMysql SINC"
            ' The entry combines strResponse, the exception text and stack trace, the Windows user
            ' name and the time, and is written under C:\JOIN\LOG\; rows handled before the
            ' failure stay deleted.
            msgLog = "Erro no processo " & vbCrLf & strResponse & vbCrLf & vbCrLf & ex.Message & vbCrLf & ex.StackTrace & "|" & Environment.UserName & "|" & FormatDateTime(Now, Microsoft.VisualBasic.DateFormat.GeneralDate)
            _log.Log("C:\JOIN\LOG\", msgLog, funcao)
            _log = Nothing
        End Try
        tonomeiodeumaconversacombubble = False
    End Function
End Class
